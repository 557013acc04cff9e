/*
 * Applies metadata and content types to items in a destination list during an update run.
 * ProcessItem drives one item: it saves staged metadata, sets the counters and status fields that
 * WriteItemResult and UpdateImportProcessUI read, then handles delete actions and passes the item
 * on to the traversal helpers ht, hs and hv. The three UpdateMetadataFrom methods fill an item's
 * fields from a source row, from mapping text or from ku results. Each walks _listCache.awc, skips
 * excluded fields, converts values through jn with default, user and domain fallbacks, and reports
 * through CheckRequiredValue. The SetContentType overloads find a destination content type by
 * name, stage its name and Id, leave the match in fw and return a message when nothing could be
 * applied.
 */
namespace ListUpdaterEngine {
    using System;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Data;
    using System.Globalization;
    
    
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        
        /// <summary>
        /// Chooses the check-in comment into ev. FromMetadataColumn leaves ev unchanged when ImportedMetadataTable
        /// lacks the named column. Errors are only logged, so ev may keep the previous item's
        /// comment.
        /// </summary>
        private void SetCheckInComment(RemoteSiteModel.DocumentRecord document)
        {
            try
            {
                // There is no default branch, so any other option value leaves ev exactly as it
                // was before the call.
                switch (this._taskSettings.FileOptions.DefaultCheckInCommentOption)
                {
                    case Pelvera.DocKIT.Controls.CheckInCommentOptions.CommentsFromXml:
                        // Only this branch uses the document argument: the comment comes from the
                        // document record itself.
                        this.ev = document.__n53024a1aa48d930a7d22293a();
                        break;
                    case Pelvera.DocKIT.Controls.CheckInCommentOptions.FixedValue:
                        // With FixedValue, the CheckInComments setting is used as the literal
                        // comment text.
                        this.ev = this._taskSettings.FileOptions.CheckInComments;
                        break;
                    case Pelvera.DocKIT.Controls.CheckInCommentOptions.FromMetadataColumn:
                        // In this mode the same CheckInComments setting is read as a column name,
                        // not as text. The column is checked on ImportedMetadataTable and then
                        // read from fe under that same name.
                        if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.FileOptions.CheckInComments))
                        {
                            this.ev = this.fe[this._taskSettings.FileOptions.CheckInComments].ToString();
                        }
                        break;
                }
            }
            catch (System.Exception ex)
            {
                // Only the exception message is logged and nothing is rethrown, so the caller
                // carries on with whatever ev holds.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aje(), ex.Message);
            }
        }
        
        /// <summary>
        /// The first source registered for a content type name is kept, and later calls with the
        /// same name are ignored. The lookup is case-sensitive unless ContentTypeSources was created with a
        /// comparer.
        /// </summary>
        private void AddContentTypeSource(string contentTypeName, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource source)
        {
            if ((this._listCache.ContentTypeSources.ContainsKey(contentTypeName) == false))
            {
                this._listCache.ContentTypeSources.Add(contentTypeName, source);
            }
        }
        
        /// <summary>
        /// Runs one item through update, delete and folder traversal. Status fields (_actionName, _actionDestination, ResultNumber,
        /// ResultRemarks, ha, hb) are reset at the start so nothing carries over from the previous item. hj
        /// counts every call and hk counts only successful updates. Returns false to stop the
        /// caller when a delete or folder option says this item ends the run.
        /// </summary>
        private bool ProcessItem(RemoteSiteModel.LibraryFolder item, string itemName, bool updateItem, double progressStep, bool isLibrary)
        {
            // success starts true and changes only inside the save block. Paths that never reach
            // that block return true at the end unless an early return happens first.
            bool success = true;
            string errorMessage;
            // itemUrl is captured once for the error log. _actionDestination gets the same URL
            // through a second GetFullUrl call.
            string itemUrl = item.GetFullUrl();
            RemoteSiteModel.ExportItem file = null;
            this._actionName = u.aiy();
            this._actionDestination = item.GetFullUrl();
            this.ResultNumber = 0;
            this.ResultRemarks = "";
            this.ha = "";
            // hb records local time, not UTC, as the start of this item's action.
            this.hb = System.DateTime.Now;
            // The UI is refreshed right after the reset, so it shows the new item before any
            // remote work starts.
            this.UpdateImportProcessUI();
            this.hj++;
            // The update block is skipped for delete actions and when the item's value from this
            // method equals _destinationList's. Deletion is handled further down instead.
            if (((this.gc != ListUpdaterEngine.TaskRunnerCore.ItemActionOptions.Delete) 
                        && (this._destinationList.GetFullUrl() != item.GetFullUrl())))
            {
                // ls runs before jc, so it acts even on items that jc then rejects.
                this.ls(item);
                // jc decides whether this item takes part at all. Items it rejects get no status,
                // no counters beyond hj and no WriteItemResult call.
                if (this.jc(item, itemName, isLibrary))
                {
                    // 1 is the starting status for an item that passes jc. Every failure path
                    // below overwrites it with -800.
                    this.ResultNumber = 1;
                    errorMessage = string.Empty;
                    // Saving happens only when both ea and ec are false. When ea is true, nothing
                    // in this method sets a failure status for the item.
                    if (((this.ea == false) 
                                && (this.ec == false)))
                    {
                        try
                        {
                            // With updateItem false, all remote writes are skipped, but the
                            // finally block still counts the item in hk and gives it the aja
                            // status.
                            if (updateItem)
                            {
                                if (isLibrary)
                                {
                                    // file is the ExportItem obtained from the folder item. The
                                    // save steps and cOTqBZ act on it rather than on item.
                                    file = item.GetListItems();
                                    // With VersionSuppressRequired, qu is called instead of SaveMetadata,
                                    // so success stays true and the later steps still run. Without
                                    // it but with UUlxKZ, SaveMetadata runs first and qu is called
                                    // afterwards with true, even if SaveMetadata failed.
                                    if (this._taskSettings.FileOptions.VersionSuppressRequired == true)
                                    {
                                        // qu is passed VersionSuppressRequired, which is always
                                        // true inside this branch.
                                        this._x64updater.qu(file, this._taskSettings.FileOptions.VersionSuppressRequired);
                                    }
                                    else
                                    {
                                        if (this.UUlxKZ == true)
                                        {
                                            success = file.SaveMetadata();
                                            this._x64updater.qu(file, true);
                                        }
                                        else
                                        {
                                            success = file.SaveMetadata();
                                        }
                                    }
                                    // When ix returns true after a good save, file is fetched
                                    // again from item, so cOTqBZ gets the record from that later
                                    // call.
                                    if (((success == true) 
                                                && this.ix(item, this.B7msN)))
                                    {
                                        file = item.GetListItems();
                                    }
                                    if (success == true)
                                    {
                                        // cOTqBZ runs only after a good save, and its result
                                        // becomes the item's final result. A false here takes the
                                        // failure path in finally.
                                        success = this.cOTqBZ(file);
                                    }
                                }
                                else
                                {
                                    // List items follow the same order of SaveMetadata then ix, but ix's
                                    // result is ignored here. jt runs whether or not SaveMetadata
                                    // succeeded.
                                    success = item.SaveMetadata();
                                    if (success == true)
                                    {
                                        this.ix(item, this.B7msN);
                                    }
                                    this.jt(item);
                                }
                            }
                            else
                            {
                                success = true;
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // Any exception in the save steps becomes a failure. Its message is
                            // kept for ResultRemarks and logged together with the item URL.
                            success = false;
                            errorMessage = ex.Message;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiz(), itemUrl, errorMessage);
                        }
                        finally
                        {
                            // The counters are settled in finally so they run on both the normal
                            // and the exception path. An empty message is not appended to ResultRemarks,
                            // so a plain false from SaveMetadata leaves ResultRemarks unchanged.
                            if (success == true)
                            {
                                // Only this branch increases hk, so hk counts items whose save, or
                                // skipped save, ended as a success.
                                this.hk++;
                                this.ha = u.aja();
                            }
                            else
                            {
                                // -800 is the failure code this method uses everywhere. Here it is
                                // paired with the ajb status.
                                this.ResultNumber = -800;
                                this.ha = u.ajb();
                                if ((errorMessage != string.Empty))
                                {
                                    // kp is given the new exception message first and the existing
                                    // remarks second.
                                    this.ResultRemarks = this.kp(errorMessage, this.ResultRemarks);
                                }
                            }
                        }
                    }
                    else
                    {
                        // With ec true and ea false, no save is tried and the item is marked
                        // failed with -800 and ajb. ec then also causes fd to be added below.
                        if ((this.ea == false))
                        {
                            this.ResultNumber = -800;
                            this.ha = u.ajb();
                        }
                    }
                    // ubryP adds metadata validation output. lw runs at most once while ft stays
                    // true, and only when eb is true. ft is set before the call.
                    if ((this.ubryP == true))
                    {
                        if (((this.ft == false) 
                                    && (this.eb == true)))
                        {
                            this.ft = true;
                            this.lw();
                        }
                        // lq receives fe and the current MetadataValidationMessage. The message is
                        // then joined to ResultRemarks after the adz prefix, with kp's arguments
                        // in the opposite order from the one used for exception text.
                        this.lq(this.fe, this.MetadataValidationMessage);
                        this.ResultRemarks = this.kp(this.ResultRemarks, (u.adz() + this.MetadataValidationMessage));
                    }
                    if ((this.ec == true))
                    {
                        // A separator is added only when ResultRemarks already has text and does not yet
                        // end with one. This keeps a single separator before fd is appended.
                        if (((this.ResultRemarks != string.Empty) 
                                    && (this.ResultRemarks.EndsWith(u.acn()) == false)))
                        {
                            this.ResultRemarks = (this.ResultRemarks + u.aco());
                        }
                        // fd is appended after the aea prefix every time ec is true, whether or
                        // not a separator was needed.
                        this.ResultRemarks = (this.ResultRemarks + (u.aea() + this.fd));
                    }
                    // WriteItemResult is called only for real updates, so the updateItem false case produces
                    // no entry from this point.
                    if ((updateItem == true))
                    {
                        this.WriteItemResult();
                    }
                }
            }
            // Delete handling runs only for the ua task type. It is outside the update block, so
            // it also reaches items that jc rejected and items equal to _destinationList.
            if ((this._taskType == u.ua()))
            {
                // When ga differs from to, a Delete action checks hu first. A false result lets jk
                // handle the item. A true result records a -800 failure with the ajc status and
                // ajd remarks instead.
                if ((this.ga != u.to()))
                {
                    if ((this.gc == ListUpdaterEngine.TaskRunnerCore.ItemActionOptions.Delete))
                    {
                        if ((this.hu(item, progressStep) == false))
                        {
                            this.jk(item);
                        }
                        else
                        {
                            this.ResultNumber = -800;
                            this.ha = u.ajc();
                            this.ResultRemarks = u.ajd();
                            // This WriteItemResult call does not depend on updateItem, so a delete
                            // failure is written even when no update was requested.
                            this.WriteItemResult();
                        }
                    }
                    // With ReferenceOption on, every ua item that reaches this branch returns
                    // false here. The traversal, disposal and progress steps at the end of the
                    // method are then not reached.
                    if ((this._taskSettings.Metadata.ReferenceOption == true))
                    {
                        return false;
                    }
                }
                else
                {
                    // When ga equals to, jk's result is returned directly, but only if the item is
                    // not VfFML, TraverseFolderForDeleteAction is 0 and jc accepts the item.
                    if (((item.Equals(this.VfFML) == false) 
                                    && (this._taskSettings.FolderOptions.TraverseFolderForDeleteAction == 0)))
                    {
                        // jc is called again, this time with the URL as the name, even if it
                        // already ran above with itemName.
                        if (this.jc(item, item.GetFullUrl(), isLibrary))
                        {
                            return this.jk(item);
                        }
                    }
                }
            }
            // ht is called unless GetList's value is exactly 1, in which case hs is called. Both
            // get the same progress step.
            if ((item.GetList().__n44743630dc4ac83e8f128480() != 1))
            {
                // Example: a GetList value of 0 or 2 calls ht. Only a value of exactly 1 calls hs.
                this.ht(item, progressStep);
            }
            else
            {
                this.hs(item, progressStep);
            }
            // ProcessTopLevelOnly can end the method after ht or hs and before hv. In ua tasks it
            // does so when TraverseFolderForDeleteAction is not 0. In other tasks it does so when
            // ProcessRootFolderOnly is set.
            if ((this._taskSettings.FolderOptions.ProcessTopLevelOnly == true))
            {
                if ((this._taskType == u.ua()))
                {
                    if ((this._taskSettings.FolderOptions.TraverseFolderForDeleteAction != 0))
                    {
                        return false;
                    }
                }
                else
                {
                    if ((this._taskSettings.FolderOptions.ProcessRootFolderOnly == true))
                    {
                        return false;
                    }
                    // nZeH5 is cleared only for non-ua tasks that get past the root-only check.
                    // Processing then continues into hv.
                    this.nZeH5 = false;
                }
            }
            // hv also receives isLibrary, unlike ht and hs, which get only the item and the step.
            this.hv(item, progressStep, isLibrary);
            // After hv, folder-structure deletes run the same hu and jk check as the ua branch,
            // for any task type, when the item is not VfFML and jc accepts its URL.
            if (((this._taskSettings.FolderOptions.ProcessWithFolderStructure == true) 
                        && ((this.gc == ListUpdaterEngine.TaskRunnerCore.ItemActionOptions.Delete) 
                        && ((item.Equals(this.VfFML) == false) 
                        && this.jc(item, item.GetFullUrl(), isLibrary)))))
            {
                if ((this.hu(item, progressStep) == false))
                {
                    this.jk(item);
                }
                else
                {
                    this.ResultNumber = -800;
                    this.ha = u.ajc();
                    this.ResultRemarks = u.ajd();
                    // As in the ua branch, the failure is written whatever updateItem was.
                    this.WriteItemResult();
                }
            }
            // item is disposed here, so a caller must not use it after ProcessItem returns on this
            // path. Setting the parameter to null changes only the local reference.
            if ((item != null))
            {
                item.Dispose();
                item = null;
            }
            // awv grows by progressStep for each item that reaches this point. For example, four
            // items with a step of 0.25 add 1.0.
            this.awv = (this.awv + progressStep);
            this.UpdateImportProcessUI();
            // On this path the result is the save outcome, so a failed save also returns false to
            // the caller.
            return success;
        }
        
        /// <summary>
        /// Tells the field loops whether to leave a field out because it is the reference column.
        /// Only a field whose display name equals ReferenceColumn, ignoring case, can be skipped.
        /// CreateNew never skips it, UpdateOrCreate skips it when the item already exists, and
        /// every other action skips it. A null field, a name that does not match, or an exception
        /// all give false, so the field is then processed normally.
        /// </summary>
        private bool IsReferenceColumnSkipped(RemoteSiteModel.LibraryFolder item, RemoteSiteModel.RemoteListField field)
        {
            try
            {
                if ((field != null))
                {
                    if ((string.Compare(this._taskSettings.Metadata.ReferenceColumn, field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                    {
                        switch (this.gc)
                        {
                            case ListUpdaterEngine.TaskRunnerCore.ItemActionOptions.CreateNew:
                                return false;
                            case ListUpdaterEngine.TaskRunnerCore.ItemActionOptions.UpdateOrCreate:
                                // ObjectExists queries the item itself. An exception from it is
                                // logged below and treated as not skipped.
                                return item.ObjectExists();
                            default:
                                return true;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aix(), ex.Message);
            }
            return false;
        }
        
        /// <summary>
        /// Fills the item's fields from one source row and returns the collected messages, or an
        /// empty string. changed is set by CheckRequiredValue when any field is written.
        /// </summary>
        private string UpdateMetadataFromRow(RemoteSiteModel.LibraryFolder item, System.Data.DataRow row, out bool changed)
        {
            // Every per-field message from CheckRequiredValue goes into this one builder, which is
            // returned at the end.
            System.Text.StringBuilder messages = new System.Text.StringBuilder();
            changed = false;
            // processedFields makes sure each field is written once even when several columns of
            // awc map to it. The first such column in awc order wins.
            System.Collections.Generic.List<RemoteSiteModel.RemoteListField> processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            Pelvera.DocKIT.Controls.MappingColumns mapping = null;
            RemoteSiteModel.RemoteListField field;
            string value;
            string fieldValue;
            string error;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> usersList;
            string mappedUser;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> domainsList;
            string mappedDomain;
            __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser;
            string domainName;
            string userName;
            string[] sourceDomains;
            try
            {
                // _destinationList is switched to Unspecified date handling while values are converted, and
                // finally restores Utc. This also happens after an exception or an early return.
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Unspecified);
                // awc sets the column order, and FieldsByColumn gives each column its destination
                // field.
                foreach (System.Data.DataColumn column in this._listCache.awc)
                {
                    // The inner try keeps one failing column from stopping the others. Its error
                    // is logged and the loop moves on.
                    try
                    {
                        field = null;
                        field = this._listCache.FieldsByColumn[column];
                        // A column is skipped when it has no field, when the field's display or
                        // internal name matches one of the fixed names (ignoring case), when the
                        // field was already handled, when it is the reference column to be
                        // skipped, or, in ua tasks, when fm does not contain the column.
                        if ((field == null) 
                                    || (string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (processedFields.Contains(field) == true) 
                                    || (this.IsReferenceColumnSkipped(item, field) == true) 
                                    || ((this._taskType == u.ua()) 
                                    && (this.fm.Contains(column) == false)))
                        {
                            continue;
                        }
                        // The field is marked before its value is read, so a later column mapped
                        // to it stays skipped even if this column fails.
                        processedFields.Add(field);
                        value = string.Empty;
                        if ((this._taskType == u.ua()))
                        {
                            if (((this.ImportedMetadataTable.Columns.Contains(column.ColumnName) == true) 
                                        && (this._taskSettings.Lookup.MappingOption == 0)))
                            {
                                // The row is read by the field's display name with each dot
                                // replaced by '#'. For example, a field named 'A.B' reads column
                                // 'A#B'.
                                value = row[field.GetDisplayName().Replace('.', '#')].ToString();
                            }
                            else
                            {
                                // In ua mode with mapping on, the first mapping of type abp whose
                                // destination matches the column is used. The source value is read
                                // only when ImportedMetadataTable has the column; otherwise the value stays empty.
                                foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in this.dv.ColumnMapping.Columns)
                                {
                                    if ((string.Equals(columnMapping.type, u.abp(), System.StringComparison.InvariantCultureIgnoreCase) 
                                                && (string.Equals(columnMapping.Destination, column.ColumnName, System.StringComparison.InvariantCultureIgnoreCase) == true)))
                                    {
                                        // mapping is declared outside the column loop and is never
                                        // cleared. A column without a match therefore keeps the
                                        // previous column's mapping, and the Destination check
                                        // after conversion stops that mapping's default from being
                                        // applied.
                                        mapping = columnMapping;
                                        if ((this.ImportedMetadataTable.Columns.Contains(column.ColumnName) == true))
                                        {
                                            // The mapped source column is read and trimmed. An
                                            // empty result is handled by the fallback just below.
                                            value = row[columnMapping.Source].ToString().Trim();
                                            break;
                                        }
                                        value = "";
                                        break;
                                    }
                                }
                                // An empty mapped value falls back to the row column of the same
                                // trimmed name, if ImportedMetadataTable has it.
                                if (((string.IsNullOrEmpty(value) == true) 
                                            && (this.ImportedMetadataTable.Columns.Contains(column.ColumnName) == true)))
                                {
                                    value = row[column.ColumnName.Trim()].ToString();
                                }
                            }
                        }
                        else
                        {
                            // Outside ua tasks, the row is always read by display name and no
                            // mapping is consulted.
                            value = row[field.GetDisplayName().Replace('.', '#')].ToString();
                        }
                        fieldValue = string.Empty;
                        error = string.Empty;
                        // jn converts value for the field and puts the converted form in
                        // fieldValue. A non-empty return is treated as a failed conversion by
                        // every check below.
                        error = this.jn(item, field, value, out fieldValue);
                        // When conversion fails and the mapping matches this column, the mapping's
                        // default is tried instead. A default equal to aiv means the field is
                        // skipped outright, with no message and no CheckRequiredValue call.
                        if (((string.IsNullOrEmpty(error) == false) 
                                    && (mapping != null)))
                        {
                            if ((string.Equals(mapping.Destination, column.ColumnName, System.StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                if ((string.Equals(mapping.DefaultValue, u.aiv(), System.StringComparison.InvariantCultureIgnoreCase) == true))
                                {
                                    continue;
                                }
                                value = mapping.DefaultValue.Trim();
                            }
                            // jn runs again even when the mapping belongs to another column. In
                            // that case value has not changed.
                            error = this.jn(item, field, value, out fieldValue);
                        }
                        if ((string.IsNullOrEmpty(error) == false))
                        {
                            // After a failed conversion the user template is loaded again for each
                            // field. The raw value is looked up case-insensitively. With no match,
                            // nothing is retried and the error stands.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.UserTemplateName, true, false);
                            if ((this.dx != null))
                            {
                                usersList = this.dx.PermissionsMapping.UsersList;
                                mappedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in usersList)
                                {
                                    // Example: a raw value 'jsmith' matches a Source of 'JSMITH',
                                    // and jn is retried with that entry's Destination.
                                    if ((string.Equals(userMapping.Source, value, System.StringComparison.InvariantCultureIgnoreCase) == true))
                                    {
                                        mappedUser = userMapping.Destination;
                                        break;
                                    }
                                }
                                if ((string.IsNullOrEmpty(mappedUser) == false))
                                {
                                    error = this.jn(item, field, mappedUser, out fieldValue);
                                }
                            }
                        }
                        if ((string.IsNullOrEmpty(error) == false))
                        {
                            // The domain template is tried whenever an error is still left,
                            // including after a failed user mapping. Loading it replaces dx.
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            if ((this.dx != null))
                            {
                                domainsList = this.dx.PermissionsMapping.DomainsList;
                                mappedDomain = string.Empty;
                                // GetDomainName gives the domain part of value, and umsqI gives
                                // userName, which is used to build the mapped account.
                                accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                domainName = accountParser.GetDomainName(value);
                                userName = accountParser.umsqI(value);
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainsList)
                                {
                                    // A domain mapping's Source may list several domains separated
                                    // by commas. Each one is trimmed and compared ignoring case,
                                    // so a Source of 'A, B' matches a domainName of 'b'.
                                    sourceDomains = domainMapping.Source.Split(new char[] {
                                                ','});
                                    foreach (string sourceDomain in sourceDomains)
                                    {
                                        if ((string.Equals(sourceDomain.Trim(), domainName.Trim(), System.StringComparison.InvariantCultureIgnoreCase) == true))
                                        {
                                            // The shape of the result depends on whether
                                            // Destination contains xg. With it, userName comes
                                            // first, joined by axt. Without it, Destination comes
                                            // first, joined by va.
                                            if ((domainMapping.Destination.Contains(u.xg()) == true))
                                            {
                                                mappedDomain = (userName + (u.axt() + domainMapping.Destination));
                                            }
                                            else
                                            {
                                                mappedDomain = (domainMapping.Destination + (u.va() + userName));
                                            }
                                            // break leaves only the inner loop. A later domain
                                            // mapping that also matches overwrites mappedDomain,
                                            // so the last match wins.
                                            break;
                                        }
                                    }
                                }
                                // jn is retried even when no domain matched. mappedDomain is then
                                // empty.
                                error = this.jn(item, field, mappedDomain, out fieldValue);
                            }
                        }
                        // CheckRequiredValue gets the value that was last tried and the last error, so a mapped
                        // user or domain is reported in place of the raw value.
                        this.CheckRequiredValue(field, value, fieldValue, error, messages, ref changed);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
                    }
                }
                if ((messages.Length == 0))
                {
                    return string.Empty;
                }
                return messages.ToString();
            }
            catch (System.Exception ex)
            {
                // An error outside the per-column loop is logged, and an empty string is returned.
                // changed keeps any true value already set.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
            }
            finally
            {
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
            }
            return string.Empty;
        }
        
        /// <summary>
        /// Fills the item's fields from the column mapping itself. For each destination column, the
        /// trimmed Source text of a matching mapping is converted by jn and passed to
        /// CheckRequiredValue. Skip rules, date handling, error logging and the return value follow
        /// UpdateMetadataFromRow, except that ua tasks filter by the names in fn and no default,
        /// user or domain fallback is tried.
        /// </summary>
        private string UpdateMetadataFromMapping(RemoteSiteModel.LibraryFolder item, System.Data.DataRow row, out bool changed)
        {
            System.Text.StringBuilder messages = new System.Text.StringBuilder();
            changed = false;
            System.Collections.Generic.List<RemoteSiteModel.RemoteListField> processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            RemoteSiteModel.RemoteListField field;
            string value;
            string sourceValue;
            string fieldValue;
            string error;
            try
            {
                // Values are converted as Unspecified while the loop runs, and finally sets Utc
                // again on every exit.
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Unspecified);
                foreach (System.Data.DataColumn column in this._listCache.awc)
                {
                    try
                    {
                        field = null;
                        field = this._listCache.FieldsByColumn[column];
                        // These are the same exclusions as in UpdateMetadataFromRow, except that
                        // the ua filter checks column names against fn instead of columns against
                        // fm.
                        if ((field == null) 
                                    || (string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (processedFields.Contains(field) == true) 
                                    || (this.IsReferenceColumnSkipped(item, field) == true) 
                                    || ((this._taskType == u.ua()) 
                                    && (this.fn.Contains(column.ColumnName) == false)))
                        {
                            continue;
                        }
                        processedFields.Add(field);
                        value = string.Empty;
                        sourceValue = string.Empty;
                        // The loop does not break, so when several mappings name this column as
                        // Destination, the last one wins. With no match, value stays empty and jn
                        // is called with an empty string.
                        foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in this.dv.ColumnMapping.Columns)
                        {
                            if ((string.Equals(columnMapping.Destination, column.ColumnName, System.StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                sourceValue = columnMapping.Source.Trim();
                                value = sourceValue;
                            }
                        }
                        fieldValue = string.Empty;
                        error = string.Empty;
                        error = this.jn(item, field, value, out fieldValue);
                        // Any error from jn is passed straight to CheckRequiredValue, with no
                        // retry.
                        this.CheckRequiredValue(field, value, fieldValue, error, messages, ref changed);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
                    }
                }
                if ((messages.Length == 0))
                {
                    return string.Empty;
                }
                return messages.ToString();
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
            }
            finally
            {
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
            }
            return string.Empty;
        }
        
        /// <summary>
        /// Fills the item's fields from values that ku computes for each mapped column of row, and
        /// only for columns named in HCi25. A failed conversion falls back to the mapping's
        /// default, then to the user list of the currently loaded dx, then to the domain template.
        /// Errors from ku are added to the messages with the column's Destination. Date handling,
        /// skip rules and the return value follow UpdateMetadataFromRow.
        /// </summary>
        private string UpdateMetadataFromLookup(RemoteSiteModel.LibraryFolder item, System.Data.DataRow row, out bool changed)
        {
            System.Text.StringBuilder messages = new System.Text.StringBuilder();
            changed = false;
            System.Collections.Generic.List<RemoteSiteModel.RemoteListField> processedFields = new System.Collections.Generic.List<RemoteSiteModel.RemoteListField>();
            Pelvera.DocKIT.Controls.MappingColumns mapping = null;
            RemoteSiteModel.RemoteListField field;
            string value;
            string fieldValue;
            string error;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> usersList;
            string mappedUser;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> domainsList;
            string mappedDomain;
            __nd696e69bc17857f94b8e2375.NTFSAttributeReader accountParser;
            string domainName;
            string userName;
            try
            {
                // Values are converted as Unspecified during the loop, and finally sets Utc again
                // however the method exits.
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Unspecified);
                foreach (System.Data.DataColumn column in this._listCache.awc)
                {
                    try
                    {
                        field = null;
                        field = this._listCache.FieldsByColumn[column];
                        if ((field == null) 
                                    || (string.Compare(u.vp(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.vo(), field.GetDisplayName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ahd(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.Ϊ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.έ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ΰ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.xn(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.τ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.ais(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.agg(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (string.Compare(u.μ(), field.GetInternalName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0) 
                                    || (processedFields.Contains(field) == true) 
                                    || (this.IsReferenceColumnSkipped(item, field) == true) 
                                    || (this.HCi25.Contains(column.ColumnName) == false))
                        {
                            // Unlike the other two methods, the HCi25 filter applies whatever the
                            // task type is.
                            continue;
                        }
                        processedFields.Add(field);
                        value = string.Empty;
                        foreach (Pelvera.DocKIT.Controls.MappingColumns columnMapping in this.dv.ColumnMapping.Columns)
                        {
                            if ((string.Equals(columnMapping.Destination, column.ColumnName, System.StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                mapping = columnMapping;
                                row[columnMapping.Source].ToString().Trim();
                                // ku receives the column name and the whole row. Its error text
                                // goes into the shared _FunctionerrorMessage field, which is
                                // overwritten for each mapped column.
                                value = this.ku(column.ColumnName, row, false, out this._FunctionerrorMessage);
                                if ((string.IsNullOrEmpty(this._FunctionerrorMessage) == false))
                                {
                                    // A ku error is recorded with ait and aiu around the
                                    // destination name. Conversion still goes ahead with whatever
                                    // value ku returned.
                                    messages.Append((u.ait() + (columnMapping.Destination + (u.aiu() + this._FunctionerrorMessage))));
                                }
                                // Here the first matching mapping is used, unlike
                                // UpdateMetadataFromMapping, where the last one wins.
                                break;
                            }
                        }
                        fieldValue = string.Empty;
                        error = string.Empty;
                        error = this.jn(item, field, value, out fieldValue);
                        if (((string.IsNullOrEmpty(error) == false) 
                                    && (mapping != null)))
                        {
                            if ((string.Equals(mapping.Destination, column.ColumnName, System.StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                if ((string.Equals(mapping.DefaultValue, u.aiv(), System.StringComparison.InvariantCultureIgnoreCase) == true))
                                {
                                    continue;
                                }
                                value = mapping.DefaultValue.Trim();
                            }
                            error = this.jn(item, field, value, out fieldValue);
                        }
                        // The user fallback uses dx as it is, without loading the user template.
                        // It reads whatever template was loaded last, which after a domain lookup
                        // for an earlier field is the domain template.
                        if (((string.IsNullOrEmpty(error) == false) 
                                    && (this.dx != null)))
                        {
                            usersList = this.dx.PermissionsMapping.UsersList;
                            mappedUser = string.Empty;
                            foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in usersList)
                            {
                                if ((string.Equals(userMapping.Source, value, System.StringComparison.InvariantCultureIgnoreCase) == true))
                                {
                                    mappedUser = userMapping.Destination;
                                    break;
                                }
                            }
                            if ((string.IsNullOrEmpty(mappedUser) == false))
                            {
                                error = this.jn(item, field, mappedUser, out fieldValue);
                            }
                        }
                        if ((string.IsNullOrEmpty(error) == false))
                        {
                            this.dx = Pelvera.DocKIT.Controls.PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this._taskSettings.Lookup.DomainTemplateName, false, true);
                            if ((this.dx != null))
                            {
                                domainsList = this.dx.PermissionsMapping.DomainsList;
                                mappedDomain = string.Empty;
                                accountParser = new __nd696e69bc17857f94b8e2375.NTFSAttributeReader();
                                domainName = accountParser.GetDomainName(value);
                                userName = accountParser.umsqI(value);
                                // Unlike UpdateMetadataFromRow, Source is compared as a whole,
                                // without splitting on commas or trimming. The first match ends
                                // the loop.
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainsList)
                                {
                                    if ((string.Equals(domainMapping.Source, domainName, System.StringComparison.InvariantCultureIgnoreCase) == true))
                                    {
                                        if ((domainMapping.Destination.Contains(u.xg()) == true))
                                        {
                                            mappedDomain = (userName + (u.axt() + domainMapping.Destination));
                                        }
                                        else
                                        {
                                            // Without xg, Destination and userName are joined by с
                                            // here, where UpdateMetadataFromRow uses va.
                                            mappedDomain = (domainMapping.Destination + (u.с() + userName));
                                        }
                                        break;
                                    }
                                }
                                // jn is retried even when no domain matched, with mappedDomain
                                // empty.
                                error = this.jn(item, field, mappedDomain, out fieldValue);
                            }
                        }
                        // CheckRequiredValue receives the last value tried and the last error, so
                        // a default value is reported in place of the ku result.
                        this.CheckRequiredValue(field, value, fieldValue, error, messages, ref changed);
                    }
                    catch (System.Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
                    }
                }
                if ((messages.Length == 0))
                {
                    return string.Empty;
                }
                return messages.ToString();
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aiw(), ex.Message);
            }
            finally
            {
                this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
            }
            return string.Empty;
        }
        
        /// <summary>
        /// Decides whether a source column carries metadata for a folder or a file. Only the º task
        /// type filters. There the column's trimmed name must equal, case-sensitively, the trimmed
        /// name of an entry in FolderMetadataColumns when isFolder is true, or in
        /// FileMetadataColumns otherwise. Every other task type accepts every column. Example: '
        /// Title' matches a configured 'Title ' but not 'title'.
        /// </summary>
        private bool IsMetadataColumn(bool isFolder, System.Data.DataColumn column)
        {
            if ((this._taskType == u.º()))
            {
                if ((isFolder == true))
                {
                    foreach (Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata folderColumn in this._taskSettings.FolderMetadataColumns)
                    {
                        if ((column.ColumnName.Trim() == folderColumn.ColumnName.Trim()))
                        {
                            return true;
                        }
                    }
                    return false;
                }
                foreach (Pelvera.DocKIT.AllList.Updating.Model.FileMetadata fileColumn in this._taskSettings.FileMetadataColumns)
                {
                    if ((column.ColumnName.Trim() == fileColumn.ColumnName.Trim()))
                    {
                        return true;
                    }
                }
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// Gives the same answer as IsMetadataColumn with isFolder true. In º tasks a column counts
        /// only when its trimmed name exactly matches a FolderMetadataColumns entry. Other task
        /// types accept every column.
        /// </summary>
        private bool IsFolderMetadataColumn(System.Data.DataColumn column)
        {
            if ((this._taskType == u.º()))
            {
                foreach (Pelvera.DocKIT.AllList.Updating.Model.FolderMetadata folderColumn in this._taskSettings.FolderMetadataColumns)
                {
                    if ((column.ColumnName.Trim() == folderColumn.ColumnName.Trim()))
                    {
                        return true;
                    }
                }
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// Gives the same answer as IsMetadataColumn with isFolder false. In º tasks only exact
        /// trimmed matches with FileMetadataColumns entries count. Other task types accept every
        /// column.
        /// </summary>
        private bool IsFileMetadataColumn(System.Data.DataColumn column)
        {
            if ((this._taskType == u.º()))
            {
                foreach (Pelvera.DocKIT.AllList.Updating.Model.FileMetadata fileColumn in this._taskSettings.FileMetadataColumns)
                {
                    if ((column.ColumnName.Trim() == fileColumn.ColumnName.Trim()))
                    {
                        return true;
                    }
                }
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// Looks for value in values after trimming both sides and ignoring case under the
        /// invariant culture, so ' abc ' finds 'ABC'. An empty collection gives false. value must
        /// not be null, because it is trimmed before the loop.
        /// </summary>
        private bool ContainsValue(System.Collections.Specialized.StringCollection values, string value)
        {
            bool found = false;
            value = value.Trim();
            foreach (string entry in values)
            {
                if ((string.Compare(entry.Trim(), value, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                {
                    found = true;
                    break;
                }
            }
            return found;
        }
        
        /// <summary>
        /// Looks up contentTypeName among _destinationList's content types, trimmed and ignoring
        /// case, and leaves the first name match in fw. For a document, a matching type is compiled
        /// through awa and BtwH3Z and staged on the document under those fields' internal names.
        /// Returns an empty string when the type is applied or contentTypeName is null, aiq for a
        /// match of the wrong kind, ail when no name matches, and an empty string after a logged
        /// exception.
        /// </summary>
        private string SetContentType(RemoteSiteModel.DocumentRecord document, string contentTypeName)
        {
            string message = "";
            string fieldName = "";
            string fieldValue = "";
            try
            {
                // fw is cleared first so that a match from an earlier call is not mistaken for
                // one. After the loop, fw tells whether any name matched.
                this.fw = null;
                if ((contentTypeName != null))
                {
                    foreach (RemoteSiteModel.ContentTypeInfo contentType in this._destinationList.GetContentTypes())
                    {
                        if ((string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                        {
                            this.fw = contentType;
                            // Only types whose Id does not start with aij are applied. A
                            // matching name with that prefix gives the aiq message instead.
                            if ((this.fw.Id.StartsWith(u.aij(), System.StringComparison.InvariantCultureIgnoreCase) == false))
                            {
                                // fieldName and fieldValue are passed by ref and reused. The first
                                // call fills them for the type's name, and the second overwrites
                                // them for its Id.
                                this._listCache.awa.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref fieldName, ref fieldValue);
                                document.StageMetadataValue(this._listCache.awa.GetInternalName(), fieldValue);
                                this._listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref fieldName, ref fieldValue);
                                document.StageMetadataValue(this._listCache.BtwH3Z.GetInternalName(), fieldValue);
                                // Only the first type whose name matches is considered, in the
                                // order GetContentTypes returns them.
                                break;
                            }
                            message = string.Format(u.aiq(), contentTypeName);
                            break;
                        }
                    }
                    if ((this.fw == null))
                    {
                        message = string.Format(u.ail(), contentTypeName);
                    }
                }
                return message;
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.air(), ex.Message);
                // An exception is logged and returns an empty string, the same value as success.
                return "";
            }
        }
        
        /// <summary>
        /// For folders, only content types whose Id starts with aij are applied. For files,
        /// only those that do not start with it. A name match of the other kind gives ain or aio.
        /// </summary>
        private string SetContentType(RemoteSiteModel.ExportItem file, string contentTypeName, bool isFolder)
        {
            string message = "";
            string fieldName = "";
            string fieldValue = "";
            try
            {
                // fw is reset so that only a name match made in this call is left in it.
                this.fw = null;
                if ((contentTypeName != null))
                {
                    // The folder and file branches differ only in whether the Id must start with
                    // aij and in the message given for a match of the wrong kind.
                    if ((isFolder == true))
                    {
                        foreach (RemoteSiteModel.ContentTypeInfo contentType in this._destinationList.GetContentTypes())
                        {
                            if ((string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                            {
                                this.fw = contentType;
                                if ((this.fw.Id.StartsWith(u.aij(), System.StringComparison.InvariantCultureIgnoreCase) == true))
                                {
                                    // As in the document overload, the same ref pair is filled
                                    // first with the compiled name and then overwritten with the
                                    // compiled Id.
                                    this._listCache.awa.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref fieldName, ref fieldValue);
                                    file.StageMetadataValue(this._listCache.awa.GetInternalName(), fieldValue);
                                    this._listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref fieldName, ref fieldValue);
                                    file.StageMetadataValue(this._listCache.BtwH3Z.GetInternalName(), fieldValue);
                                    break;
                                }
                                message = string.Format(u.ain(), contentTypeName);
                                break;
                            }
                        }
                    }
                    else
                    {
                        foreach (RemoteSiteModel.ContentTypeInfo contentType in this._destinationList.GetContentTypes())
                        {
                            if ((string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                            {
                                this.fw = contentType;
                                if ((this.fw.Id.StartsWith(u.aij(), System.StringComparison.InvariantCultureIgnoreCase) == false))
                                {
                                    this._listCache.awa.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref fieldName, ref fieldValue);
                                    file.StageMetadataValue(this._listCache.awa.GetInternalName(), fieldValue);
                                    this._listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref fieldName, ref fieldValue);
                                    file.StageMetadataValue(this._listCache.BtwH3Z.GetInternalName(), fieldValue);
                                    break;
                                }
                                message = string.Format(u.aio(), contentTypeName);
                                break;
                            }
                        }
                    }
                    if ((this.fw == null))
                    {
                        // This overload uses aip for an unknown name, where the other two use ail.
                        message = string.Format(u.aip(), contentTypeName);
                    }
                }
                return message;
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.axv(), ex.Message);
                // An exception is logged and gives an empty string, which the caller cannot tell
                // apart from success.
                return "";
            }
        }
        
        /// <summary>
        /// For list items, only content types whose Id starts with aij are applied. Other
        /// matches give aik, and an unknown name gives ail.
        /// </summary>
        private string SetContentType(RemoteSiteModel.LibraryFolder item, string contentTypeName)
        {
            string message = "";
            string fieldName = "";
            string fieldValue = "";
            try
            {
                // fw is reset so that only a match from this call remains in it.
                this.fw = null;
                if ((contentTypeName != null))
                {
                    foreach (RemoteSiteModel.ContentTypeInfo contentType in this._destinationList.GetContentTypes())
                    {
                        if ((string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                        {
                            this.fw = contentType;
                            // This check is the reverse of the document overload: here the Id must
                            // start with aij for the type to be staged.
                            if ((this.fw.Id.StartsWith(u.aij(), System.StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                this._listCache.awa.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref fieldName, ref fieldValue);
                                // The compiled name and Id are staged on the item under the
                                // internal names of awa and BtwH3Z, in that order.
                                item.StageMetadataValue(this._listCache.awa.GetInternalName(), fieldValue);
                                this._listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref fieldName, ref fieldValue);
                                item.StageMetadataValue(this._listCache.BtwH3Z.GetInternalName(), fieldValue);
                                break;
                            }
                            message = string.Format(u.aik(), contentTypeName);
                            break;
                        }
                    }
                    if ((this.fw == null))
                    {
                        message = string.Format(u.ail(), contentTypeName);
                    }
                }
                return message;
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aim(), ex.Message);
                // An exception is logged and gives an empty string, the same value as a successful
                // apply.
                return "";
            }
        }
    }
}
