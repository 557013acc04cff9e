/*
 * Writes mapped source values onto import items, each of which is either a FileItem or a
 * DocumentSource, and collects the system and mapped column values for those items. MapSourceValue
 * rewrites a semicolon-separated list of accounts through the user mappings and then the domain
 * mappings, and hands the joined result to WriteFieldValue. WriteFieldValue chooses a conversion
 * path from the mapping's field type. BuildFieldValues and CollectMappedValues build FieldValue
 * lists in a fixed order. ResolveColumnValue, ApplyNamedFieldValue and ParseApprovalStatus turn
 * column rules, content type names and status text into values. Most failures are caught and
 * logged, then returned as error text or a partial result rather than thrown.
 */
namespace DocumentImport
{
    using ExportContracts;
    using ImportModels;
    using Resources;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Text;
    using TaskModels;
    using Pelvera.DocKIT.Controls;
    using Pelvera.Dockit.Importing.DocKITListManagement12;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.Windows.Application.Logging;

    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Returns error text, which is empty on success, and passes out the converted value from
        /// WriteFieldValue. Each account is mapped on its own, the results are joined with
        /// Messages.ValueSeparator(), trailing ';' characters are trimmed, and the joined string is
        /// written once. Any exception, including a null sourceValue failing at Split, is logged
        /// and its message returned.
        /// </summary>
        private string MapSourceValue(ImportSession item, ColumnMapping mapping, FieldSet fieldSet, string sourceValue, out string convertedValue)
        {
            string error = string.Empty;
            string values = string.Empty;
            convertedValue = string.Empty;
            try
            {
                values = sourceValue;
                // Split keeps empty entries, so "a;b;" yields "a", "b" and "", and each of the
                // three is mapped and appended.
                string[] accounts = values.Split(new char[] { ';' });
                string mappedAccount = string.Empty;
                string resolveError = string.Empty;
                StringBuilder builder = new StringBuilder();
                // Declared outside the loop and reassigned only when UserMappings has entries.
                // With no user mappings it stays at the unresolved marker, so every account goes
                // through the domain step.
                string userId = Messages.UnresolvedUserId();
                foreach (string account in accounts)
                {
                    if (UserMappings != null && UserMappings.Count > 0)
                    {
                        // mappedAccount is reset to the raw account for each mapping tried. The
                        // first mapping that either carries both pattern tokens or matches the
                        // trimmed account case-insensitively wins. If none matches, the raw
                        // account is kept, so the order of UserMappings matters.
                        foreach (MappingUsers userMapping in UserMappings)
                        {
                            mappedAccount = account;
                            // A pattern mapping is applied to any account without comparing it, so
                            // it ends the search and any exact-match entries after it are never
                            // reached.
                            if (userMapping.Source.Contains(Messages.PatternStartToken()) && userMapping.Source.Contains(Messages.PatternEndToken()))
                            {
                                mappedAccount = SplitAndBuildName(account, userMapping.Source, userMapping.Destination);
                                break;
                            }
                            if (string.Equals(userMapping.Source.Trim(), account.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                mappedAccount = userMapping.Destination;
                                break;
                            }
                        }
                        // The mapped or raw account is resolved as an email-address query. Only
                        // the returned id is used; resolveError is shared by all accounts and not
                        // read here.
                        userId = fieldSet.GetUserService().ResolveUserId(mappedAccount, UserIDQueryType.EmailAddress, ref resolveError);
                    }
                    // The domain step runs only when resolution gave one of the two unresolved or
                    // invalid markers. A resolved account keeps its user-mapped form.
                    if (userId == Messages.UnresolvedUserId() || userId == Messages.InvalidUserId())
                    {
                        if (DomainMappings != null && DomainMappings.Count > 0)
                        {
                            // Domain and account parts are taken from the raw account.
                            // mappedAccount is reset to it as well, so a user-mapping result is
                            // replaced from here on.
                            string domainName = ExportDb.GetDomainName(account);
                            string accountName = ExportDb.GetAccountName(account);
                            mappedAccount = account;
                            // The inner break only leaves the comma-separated domain list, and the
                            // outer loop keeps going. A later DomainMappings entry that also
                            // matches therefore overwrites an earlier one, and the last match
                            // wins.
                            foreach (MappingDomains domainMapping in DomainMappings)
                            {
                                string[] sourceDomains = domainMapping.Source.Split(new char[] { ',' });
                                foreach (string sourceDomain in sourceDomains)
                                {
                                    if (string.Equals(sourceDomain.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A destination containing a dot is placed after the
                                        // account name, e.g. "example.org" gives accountName +
                                        // UserDomainSeparator + "example.org". Otherwise the
                                        // destination goes before the name with
                                        // DomainUserSeparator.
                                        if (domainMapping.Destination.Contains('.'))
                                        {
                                            mappedAccount = accountName + Messages.UserDomainSeparator() + domainMapping.Destination;
                                            break;
                                        }
                                        mappedAccount = domainMapping.Destination + Messages.DomainUserSeparator() + accountName;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    // Every account is appended with the separator, including empty or unmatched
                    // ones, and the trailing ';' characters are trimmed below.
                    builder.Append(mappedAccount + Messages.ValueSeparator());
                }
                if (!string.IsNullOrEmpty(builder.ToString()))
                {
                    // values serves only as the non-empty gate below. If the joined accounts trim
                    // down to nothing, no write happens and the error stays empty.
                    values = builder.ToString().Trim().TrimEnd(new char[] { ';' });
                }
                if (!string.IsNullOrEmpty(values))
                {
                    error = WriteFieldValue(item, mapping, builder.ToString().Trim().TrimEnd(new char[] { ';' }), out convertedValue);
                }
            }
            catch (Exception ex)
            {
                // convertedValue may already have been set by WriteFieldValue before the
                // exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.MapSourceValueError(), ex.Message);
                error = ex.Message;
            }
            return error;
        }

        /// <summary>
        /// Builds the system field values in a fixed order: content type, approval status, approval
        /// comment, created date, modified date, created by and modified by. A check-in comment is
        /// added eighth for files only. The approval status in slot 1 is turned to text and fed to
        /// the comment builder in slot 2.
        /// </summary>
        private List<FieldValue> BuildFieldValues(Dictionary<string, object> metadata, FieldSet fieldSet, ImportSession item, SiteHandler handler, string itemPath)
        {
            bool isFile = false;
            string approvalStatus = string.Empty;
            List<FieldValue> fieldValues = null;
            FieldValue[] results = null;
            try
            {
                fieldValues = new List<FieldValue>();
                // The test compares exact types, so a subclass matches neither branch. results
                // then stays null, the first Add throws, and the catch returns an empty list.
                if (typeof(FileItem).Equals(item.GetType()))
                {
                    results = new FieldValue[8];
                    isFile = true;
                    FileItem fileItem = item as FileItem;
                    results[0] = BuildContentTypeResult(metadata, fieldSet, fileItem, handler.ContentTypeIdMapping, handler.ContentTypeNameMapping, itemPath);
                    results[1] = BuildApprovalStatusResult(metadata, fieldSet, itemPath);
                    // approvalStatus stays empty when the status value is null, and the comment
                    // builder is given that empty text.
                    if (results[1].Value != null)
                    {
                        approvalStatus = results[1].Value.ToString();
                    }
                    results[2] = ResolveApprovalComment(metadata, approvalStatus, itemPath);
                    results[3] = ResolveCreatedDate(metadata, itemPath);
                    results[4] = ResolveModifiedDate(metadata, fieldSet, fileItem, itemPath);
                    results[5] = ResolveCreatedBy(metadata, fieldSet, itemPath);
                    results[6] = ResolveModifiedBy(metadata, fileItem, itemPath);
                    results[7] = GetCheckInComment(metadata, itemPath);
                }
                else if (typeof(DocumentSource).Equals(item.GetType()))
                {
                    results = new FieldValue[7];
                    DocumentSource source = item as DocumentSource;
                    results[0] = GetContentType(metadata, fieldSet, source, handler.ContentTypeIdMapping, handler.ContentTypeNameMapping, itemPath);
                    results[1] = GetApprovalStatus(metadata, fieldSet, itemPath);
                    if (results[1].Value != null)
                    {
                        approvalStatus = results[1].Value.ToString();
                    }
                    results[2] = GetApproverComment(metadata, approvalStatus, itemPath);
                    results[3] = GetCreatedDate(metadata, itemPath);
                    results[4] = GetModifiedDate(metadata, fieldSet, source, itemPath);
                    results[5] = BuildCreatedByValue(metadata, fieldSet, itemPath);
                    results[6] = GetSourceModifiedBy(metadata, source, itemPath);
                }
                // The adds come after every builder has run, so an exception in any builder leaves
                // the list empty.
                fieldValues.Add(results[0]);
                fieldValues.Add(results[1]);
                fieldValues.Add(results[2]);
                fieldValues.Add(results[3]);
                fieldValues.Add(results[4]);
                fieldValues.Add(results[5]);
                fieldValues.Add(results[6]);
                // Only the file branch fills index 7.
                if (isFile)
                {
                    fieldValues.Add(results[7]);
                }
            }
            catch (Exception ex)
            {
                // The list is still returned after logging, holding whatever was added before the
                // failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.BuildFieldValuesError(), new object[] { itemPath, ex.Message });
            }
            return fieldValues;
        }

        /// <summary>
        /// Gathers the mapped column values for one item and returns them in this order: managed
        /// metadata, text, user, lookup, then metadata-dictionary columns. A failure is logged and
        /// the list built so far is returned.
        /// </summary>
        private List<FieldValue> CollectMappedValues(Dictionary<string, object> metadata, FieldSet fieldSet, ImportSession item, DocumentSource source, ColumnDefinition contentType, SiteHandler handler, string itemPath)
        {
            List<FieldValue> mappedValues = null;
            IEnumerable<FieldValue> metadataValues = null;
            IEnumerable<FieldValue> textValues = null;
            IEnumerable<FieldValue> userValues = null;
            IEnumerable<FieldValue> lookupValues = null;
            IEnumerable<FieldValue> managedMetadataValues = null;
            try
            {
                mappedValues = new List<FieldValue>();
                // Without a FieldMappingConfig, only the metadata-dictionary columns are
                // collected.
                if (FieldMappingConfig != null)
                {
                    textValues = BuildMappedFieldsByColumn(metadata, fieldSet, item, source, contentType, handler.TextColumns, itemPath);
                    userValues = BuildMappedFieldsByColumn(metadata, fieldSet, item, source, contentType, handler.UserColumns, itemPath);
                    lookupValues = BuildMappedFieldsByColumn(metadata, fieldSet, item, source, contentType, handler.LookupColumns, itemPath);
                    // Managed metadata has its own try, so a failure there is logged under its own
                    // label and the text, user and lookup values already built are kept.
                    if (handler.ManagedMetadataColumns.Count > 0)
                    {
                        try
                        {
                            managedMetadataValues = BuildMappedFieldsByColumn(metadata, fieldSet, item, source, contentType, handler.ManagedMetadataColumns, itemPath);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.CollectMappedValuesError(), new object[] { Messages.ManagedMetadataLabel(), ex.Message });
                        }
                    }
                }
                // Metadata columns are built only from a non-empty dictionary, through
                // BuildMappedFields, which takes no item path.
                if (metadata != null && metadata.Count > 0)
                {
                    metadataValues = BuildMappedFields(metadata, fieldSet, item, source, contentType, handler.MetadataColumns);
                }
                // Each group is appended only when its builder ran and returned a non-null
                // sequence.
                if (managedMetadataValues != null)
                {
                    mappedValues.AddRange(managedMetadataValues);
                }
                if (textValues != null)
                {
                    mappedValues.AddRange(textValues);
                }
                if (userValues != null)
                {
                    mappedValues.AddRange(userValues);
                }
                if (lookupValues != null)
                {
                    mappedValues.AddRange(lookupValues);
                }
                if (metadataValues != null)
                {
                    mappedValues.AddRange(metadataValues);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.CollectMappedValuesError(), ex.Message);
            }
            return mappedValues;
        }

        /// <summary>
        /// Sets one mapped value on the item and returns error text. The field type picks the path:
        /// entity, taxonomy (single or multi), audience, or generic conversion. Skipped and
        /// excluded columns are left unchanged with an empty error. Files and folders use the same
        /// logic, except that the folder exclusion list has one more field.
        /// </summary>
        private string WriteFieldValue(ImportSession item, ColumnMapping mapping, string value, out string convertedValue)
        {
            string fieldValue = string.Empty;
            string error = string.Empty;
            string itemName = string.Empty;
            convertedValue = string.Empty;
            try
            {
                // Any item that is not exactly a FileItem goes to the DocumentSource path. There
                // the `as` cast gives null for other types, the call throws, and the folder error
                // is logged.
                if (typeof(FileItem).Equals(item.GetType()))
                {
                    FileItem fileItem = item as FileItem;
                    try
                    {
                        // itemName is used only in the error log below.
                        itemName = fileItem.CreatedVersion();
                        if (mapping.VersionType() == Messages.EntityFieldType())
                        {
                            error = ResolveEntityFieldValue(fileItem, mapping, value, out convertedValue);
                        }
                        else if (mapping.VersionType() == Messages.TaxonomyFieldType() || mapping.VersionType() == Messages.TaxonomyMultiFieldType())
                        {
                            error = ApplyTermMetadata(fileItem, mapping, value, out convertedValue);
                        }
                        else if (mapping.VersionType() == Messages.AudienceFieldType())
                        {
                            // An audience error gets a suffix, but the value is still set. The
                            // item receives convertedValue without the prefix; the prefixed
                            // fieldValue only appears in the log.
                            error = ResolveAudienceTargets(value, out convertedValue);
                            if (!string.IsNullOrEmpty(error))
                            {
                                error += Messages.AudienceErrorSuffix();
                            }
                            fieldValue = Messages.AudiencePrefix() + convertedValue;
                            fileItem.SetFieldValue(mapping.GetInternalName(), convertedValue);
                        }
                        else if (!string.Equals(mapping.GetDisplayName(), Messages.SkippedColumnName(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField1(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField2(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField3(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField4(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField5(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField6(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField7(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField8(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField9(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Reached only when the display name is not the skipped column and the
                            // internal name is not one of the excluded fields.
                            string fieldType = mapping.VersionType();
                            if (fieldType != null)
                            {
                                // Date kinds and special fields are registered on the item before
                                // the value is converted and set.
                                if (fieldType == Messages.DateFieldType() || fieldType == Messages.DateTimeFieldType() || fieldType == Messages.PublishingDateFieldType())
                                {
                                    fileItem.SetDateFieldKind(mapping.GetInternalName(), DateTimeKind.Local);
                                }
                                else if (fieldType == Messages.SpecialFieldType())
                                {
                                    fileItem.AddSpecialField(mapping.GetInternalName());
                                }
                            }
                            // ConvertValue fills convertedValue and fieldValue by ref, and
                            // fieldValue is set on the item even when error text is returned.
                            error = mapping.ConvertValue(value, ref convertedValue, ref fieldValue, false);
                            fileItem.SetFieldValue(mapping.GetInternalName(), fieldValue);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Logs the item, the column display name and whatever fieldValue held at
                        // the time of failure.
                        error = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.WriteFileFieldError(), new object[] { itemName, mapping.GetDisplayName(), fieldValue, ex.Message });
                    }
                    // Returning here means the DocumentSource code below runs only for items that
                    // are not files.
                    return error;
                }
                // The folder path repeats the file dispatch on a DocumentSource.
                DocumentSource source = item as DocumentSource;
                try
                {
                    itemName = source.CreatedVersion();
                    if (mapping.VersionType() == Messages.EntityFieldType())
                    {
                        error = ResolveEntityFieldValue(source, mapping, value, out convertedValue);
                    }
                    else if (mapping.VersionType() == Messages.TaxonomyFieldType() || mapping.VersionType() == Messages.TaxonomyMultiFieldType())
                    {
                        error = ApplyTermMetadata(source, mapping, value, out convertedValue);
                    }
                    else if (mapping.VersionType() == Messages.AudienceFieldType())
                    {
                        error = ResolveAudienceTargets(value, out convertedValue);
                        if (!string.IsNullOrEmpty(error))
                        {
                            error += Messages.AudienceErrorSuffix();
                        }
                        fieldValue = Messages.AudiencePrefix() + convertedValue;
                        source.SetFieldValue(mapping.GetInternalName(), convertedValue);
                    }
                    else if (!string.Equals(mapping.GetDisplayName(), Messages.SkippedColumnName(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField1(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField2(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField3(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField4(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField5(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField10(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField6(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField7(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField8(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(mapping.GetInternalName(), Messages.ExcludedField9(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The exclusion list on this path also checks ExcludedField10, which the
                        // file path does not.
                        string fieldType = mapping.VersionType();
                        if (fieldType != null)
                        {
                            if (fieldType == Messages.DateFieldType() || fieldType == Messages.DateTimeFieldType() || fieldType == Messages.PublishingDateFieldType())
                            {
                                source.SetDateFieldKind(mapping.GetInternalName(), DateTimeKind.Local);
                            }
                            else if (fieldType == Messages.SpecialFieldType())
                            {
                                source.AddSpecialField(mapping.GetInternalName());
                            }
                        }
                        error = mapping.ConvertValue(value, ref convertedValue, ref fieldValue, false);
                        source.SetFieldValue(mapping.GetInternalName(), fieldValue);
                    }
                }
                catch (Exception ex)
                {
                    error = ex.Message;
                    // Failures on this path are logged with the folder message rather than the
                    // file message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.WriteFolderFieldError(), new object[] { itemName, mapping.GetDisplayName(), fieldValue, ex.Message });
                }
            }
            catch (Exception ex)
            {
                // Catches failures outside the inner tries, for example GetType on a null item.
                error = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.WriteFileFieldError(), ex.Message);
            }
            return error;
        }

        /// <summary>
        /// Chooses a value by column.type: a rename rule, a static value, a metadata lookup, or a
        /// file or folder attribute. An unknown type with a non-empty Source is treated as an
        /// attribute; otherwise the value is empty. The result is never null, and errors come back
        /// through the out parameter.
        /// </summary>
        private string ResolveColumnValue(MappingColumns column, Dictionary<string, object> metadata, string filePath, out string error)
        {
            string value = string.Empty;
            try
            {
                error = string.Empty;
                if (string.Equals(column.type, Messages.RenameRuleType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    value = ApplyRenameRule(column.Source, metadata, filePath, out error);
                    if (!string.IsNullOrEmpty(error))
                    {
                        // A rename error is prefixed with the column label and the destination
                        // column name.
                        error = Messages.ColumnLabel() + column.Destination + Messages.ColumnErrorSeparator() + error;
                    }
                }
                else if (string.Equals(column.type, Messages.StaticValueType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    value = column.Source;
                }
                else if (string.Equals(column.type, Messages.MetadataColumnType()))
                {
                    // The type test for this branch is case-sensitive, unlike the others. Keys are
                    // looked up by Source lowercased with the current culture, so Source "Title"
                    // reads the key "title". A missing key gives an empty value and no error.
                    if (metadata != null && metadata.Count > 0 && metadata.ContainsKey(column.Source.ToLower()))
                    {
                        // A null entry makes ToString throw, and the catch returns the exception
                        // message as the error.
                        value = metadata[column.Source.ToLower()].ToString().Trim();
                    }
                }
                else if (string.Equals(column.type, Messages.FileAttributeType(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(column.type, Messages.FolderAttributeType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    value = GetFileAttribute(column.Source, filePath, out error);
                }
                else if (!string.IsNullOrEmpty(column.Source))
                {
                    // An unknown column type with a Source falls back to reading an attribute, the
                    // same as the file and folder attribute types.
                    value = GetFileAttribute(column.Source, filePath, out error);
                }
                else
                {
                    value = string.Empty;
                }
            }
            catch (Exception ex)
            {
                // Any failure leaves value at whatever it held before and reports the message.
                error = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.ResolveColumnValueError(), ex.Message);
            }
            // Null results from the rename or attribute helpers are normalized to empty.
            if (value == null)
            {
                value = string.Empty;
            }
            return value;
        }

        /// <summary>
        /// Finds a content type by its trimmed name, ignoring case, among the item's field set
        /// content types. On a match it sets the ref contentType and writes the id (and for folders
        /// also the name) through the mappings. Files reject ids with the folder prefix unless they
        /// carry the document set prefix; folders accept only folder-prefixed ids. Returns error
        /// text for the wrong kind, for no match, or for an exception.
        /// </summary>
        private string ApplyNamedFieldValue(ImportSession item, string contentTypeName, ColumnMapping nameMapping, ColumnMapping idMapping, ref ColumnDefinition contentType)
        {
            string error = string.Empty;
            string fieldValue = string.Empty;
            FieldSet fieldSet = null;
            string name = string.Empty;
            try
            {
                name = contentTypeName;
                if (typeof(FileItem).Equals(item.GetType()))
                {
                    FileItem fileItem = item as FileItem;
                    fieldSet = fileItem.GetFieldSet();
                    foreach (ColumnDefinition candidate in fieldSet.GetContentTypes())
                    {
                        // The first name match decides: both outcomes break, so a later type with
                        // the same name but the other kind is never tried.
                        if (string.Compare(candidate.Name, name.Trim(), true, CultureInfo.InvariantCulture) == 0)
                        {
                            // The folder-prefix test ignores case, while the document-set test
                            // uses the default culture-sensitive comparison.
                            if (!candidate.Id.StartsWith(Messages.FolderContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase) || candidate.Id.StartsWith(Messages.DocumentSetContentTypePrefix()))
                            {
                                contentType = candidate;
                                // name is passed by ref, so the conversion may overwrite it.
                                idMapping.ConvertValue(contentType.Id, ref name, ref fieldValue, false);
                                fileItem.SetFieldValue(idMapping.GetInternalName(), fieldValue);

                                break;
                            }
                            error = string.Format(Messages.ContentTypeNotForFiles(), name);

                            break;
                        }
                    }
                }
                else if (typeof(DocumentSource).Equals(item.GetType()))
                {
                    DocumentSource source = item as DocumentSource;
                    fieldSet = source.GetFieldSet();
                    foreach (ColumnDefinition candidate in fieldSet.GetContentTypes())
                    {
                        if (string.Compare(candidate.Name, name.Trim(), true, CultureInfo.InvariantCulture) == 0)
                        {
                            if (candidate.Id.StartsWith(Messages.FolderContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                contentType = candidate;
                                // The name is written before the id, and name may be changed by
                                // each ConvertValue call in turn.
                                nameMapping.ConvertValue(contentType.Name, ref name, ref fieldValue, false);
                                source.SetFieldValue(nameMapping.GetInternalName(), fieldValue);
                                idMapping.ConvertValue(contentType.Id, ref name, ref fieldValue, false);
                                source.SetFieldValue(idMapping.GetInternalName(), fieldValue);

                                break;
                            }
                            error = string.Format(Messages.ContentTypeNotForFolders(), name);

                            break;
                        }
                    }
                }
                // This check relies on the caller passing contentType as null. A non-null incoming
                // value hides the not-found error.
                if (contentType == null && string.IsNullOrEmpty(error))
                {
                    error = string.Format(Messages.ContentTypeNotFound(), name);
                }
            }
            catch (Exception ex)
            {
                error = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.ApplyNamedFieldValueError(), ex.Message);
            }
            return error;
        }

        /// <summary>
        /// Starts from Pending, or from Draft when keepDefaultStatus is false and minor versions
        /// are enabled. It then matches the trimmed text, ignoring case, against five status names.
        /// Unknown text keeps the default and sets an error, so text "foo" with minor versions on
        /// returns Draft plus an error.
        /// </summary>
        private SPContentApprovalStatusType ParseApprovalStatus(FieldSet fieldSet, string statusText, bool keepDefaultStatus, out string error)
        {
            SPContentApprovalStatusType status = SPContentApprovalStatusType.Pending;
            error = string.Empty;
            try
            {
                // Because of short-circuit evaluation, fieldSet is consulted only when
                // keepDefaultStatus is false.
                if (!keepDefaultStatus && fieldSet.IsMinorVersionEnabled())
                {
                    status = SPContentApprovalStatusType.Draft;
                }
                if (string.Compare(Messages.ApprovedStatus(), statusText.Trim(), true, CultureInfo.InvariantCulture) == 0)
                {
                    status = SPContentApprovalStatusType.Approved;
                }
                else if (string.Compare(Messages.RejectedStatus(), statusText.Trim(), true, CultureInfo.InvariantCulture) == 0)
                {
                    status = SPContentApprovalStatusType.Denied;
                }
                else if (string.Compare(Messages.PendingStatus(), statusText.Trim(), true, CultureInfo.InvariantCulture) == 0)
                {
                    status = SPContentApprovalStatusType.Pending;
                }
                else if (string.Compare(Messages.DraftStatus(), statusText.Trim(), true, CultureInfo.InvariantCulture) == 0)
                {
                    status = SPContentApprovalStatusType.Draft;
                }
                else if (string.Compare(Messages.ScheduledStatus(), statusText.Trim(), true, CultureInfo.InvariantCulture) == 0)
                {
                    status = SPContentApprovalStatusType.Scheduled;
                }
                else
                {
                    // The message is formatted with the default status chosen above, not with the
                    // input text.
                    error = string.Format(Messages.InvalidApprovalStatus(), status);
                }
            }
            catch (Exception ex)
            {
                // On an exception, such as a null statusText, the failure is only logged. error
                // stays empty and the default status is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogSource(), Messages.ParseApprovalStatusError(), ex.Message);
            }
            return status;
        }
    }
}
