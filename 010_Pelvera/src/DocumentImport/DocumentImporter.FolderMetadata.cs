/*
 * Works out the metadata one imported folder should receive and leaves each result in fields of
 * the importer instead of returning it. It first picks source rows by import mode, because every
 * branch that reads the metadata file later looks only at the first of them. It then settles, in a
 * fixed order, content approval, created and modified dates, created-by and modified-by users, the
 * content type and the column values. Each stage builds error text, may try a configured alternate
 * value and sets its own failure flag. The user stages can also fall back to a user mapping file
 * and then a domain mapping file.
 */
using ResourceStrings = Resources.ResourceStrings;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Takes the target item and the folder's source path. The path drives the metadata-row
        /// lookup, custom-property reads and directory-owner reads. approvalError, dateErrors and
        /// userErrors are reset at the start of their stages. dateFailed, userFailed,
        /// hasColumnUpdates and columnValues are combined with OR or CombinePath, so values set
        /// before this call carry into the results.
        /// </summary>
        private void ApplyFolderMetadata(BdcFields.SharePointItem item, string path)
        {
            // Stays null when importMode is null, when it matches none of the three modes, or when
            // metadataTable is null in the file-based modes. Every later reader checks for null
            // and for zero length before touching rows[0].
            System.Data.DataRow[] rows = null;
            bool fallbackApplied = false;
            string approvalValue, datesError, createdText, createdError, createdFormat;
            bool createdEmpty, sourceCreatedEmpty;
            string sourceCreatedFormat, modifiedText, modifiedError, modifiedFormat;
            bool modifiedEmpty, sourceModifiedEmpty;
            string sourceModifiedFormat, ccdDateText, ccdKey, authorError, originalCreatedBy, createdByError, resolveError;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> usersList;
            string mappedUser;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> domainsList;
            string mappedDomainUser, domainName, accountName;
            string[] sourceDomains;
            string modifiedByError, originalModifiedBy, modifiedResolveError;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingUsers> modifiedUsersList;
            string mappedModifiedUser;
            System.Collections.Generic.List<Pelvera.DocKIT.Controls.MappingDomains> modifiedDomainsList;
            string mappedModifiedDomainUser, modifiedDomainName, modifiedAccountName;
            string[] modifiedSourceDomains;
            string contentTypeSetting, sourceContentType, previousColumnValues;
            bool hasPlainColumns;
            System.Data.DataRow plainRow;
            string plainValues;
            bool hasTemplatedColumns;
            System.Data.DataRow templatedRow;
            string templatedValues;
            bool hasMappedColumns;
            string mappedValues, mode;
            System.Data.DataRow[] singleRow;
            // importMode is compared by plain equality with each mode name from ResourceStrings. A
            // value that differs only in case, or has extra text, selects no branch and leaves
            // rows null.
            if ((mode = importMode) != null)
            {
                if (mode == ResourceStrings.ModeMetadataFile())
                {
                    if (metadataTable != null)
                    {
                        // Rows are first looked up for the folder's own path. Only an empty array
                        // triggers a second lookup under rootFolderPath; a null result does not.
                        // So a folder without its own entry inherits the root folder's rows.
                        rows = FindMetadataRows(path);
                        if (rows != null && rows.Length == 0)
                        {
                            rows = FindMetadataRows(rootFolderPath);
                        }
                    }
                }
                else if (mode == ResourceStrings.ModeBatchFile())
                {
                    if (metadataTable != null)
                    {
                        // When IsBatchFileCurrent is true, the first row of the whole table is
                        // used for this folder whatever its path. Otherwise the lookup is the same
                        // path-then-root sequence as in metadata-file mode.
                        if (IsBatchFileCurrent)
                        {
                            singleRow = new System.Data.DataRow[1];
                            singleRow[0] = metadataTable.Rows[0];
                            rows = singleRow;
                        }
                        else
                        {
                            rows = FindMetadataRows(path);
                            if (rows != null && rows.Length == 0)
                            {
                                rows = FindMetadataRows(rootFolderPath);
                            }
                        }
                    }
                }
                else if (mode == ResourceStrings.ModeNoSource())
                {
                    // Without a source, the first table row is wrapped in a one-element array, so
                    // the rest of the method treats it like a looked-up result.
                    singleRow = new System.Data.DataRow[1];
                    singleRow[0] = metadataTable.Rows[0];
                    rows = singleRow;
                }
            }
            // hasMetadata is only raised here, never cleared. It is cleared later only in the
            // content-type block, when a table exists but no row was found.
            if (rows != null && rows.Length != 0)
            {
                hasMetadata = true;
            }

            /*Content Approval*/
            approvalError = "";
            // BuildApprovalStatusMetadata runs first. Any non-empty text it returns counts as an
            // error and skips the whole block below: the status, comment, alternate and
            // approvalFailed are all left as they were. With importSettings null, nothing below
            // runs either.
            if (importSettings != null)
            {
                approvalError = BuildApprovalStatusMetadata(false);
            }
            if (approvalError == "" && importSettings != null)
            {
                switch (importSettings.MetadataSettings.FolderContentApprovalStatus)
                {
                    // Pending sets the status directly and clears the comment. The comment step
                    // below is skipped for Pending, so the comment stays empty.
                    case Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending:
                        approvalError = "";
                        approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
                        approvalComment = "";
                        break;
                    // Only the first matched row is read. SetApprovalStatus receives the cell text
                    // and returns error text, which is empty on success. With no rows this case
                    // sets nothing, so approvalError stays empty and the previous approvalStatus
                    // remains.
                    case Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.FromMetadataFile:
                        if (rows != null && rows.Length != 0)
                        {
                            if (metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderContentApprovalStatusColumnName))
                            {
                                approvalError = SetApprovalStatus(rows[0][importSettings.MetadataSettings.FolderContentApprovalStatusColumnName].ToString(), true);
                            }
                            else
                            {
                                approvalError = ResourceStrings.ColumnPrefix() + importSettings.MetadataSettings.FolderContentApprovalStatusColumnName + ResourceStrings.ColumnNotFound();
                            }
                        }
                        break;
                    // Reads the status from a custom property of the source folder at path. The
                    // comment is read from a second property into approvalComment, and that read's
                    // returned error is discarded. The status is converted only when the first
                    // read returned no error.
                    case Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.FromFile:
                        approvalValue = string.Empty;
                        approvalError = string.Empty;
                        approvalError = ReadCustomProperty(path, importSettings.MetadataSettings.FolderContentApprovalStatusColumnName, ref approvalValue);
                        ReadCustomProperty(path, importSettings.MetadataSettings.FolderContentApprovalStatusComment, ref approvalComment);
                        if (approvalError == string.Empty)
                        {
                            approvalError = SetApprovalStatus(approvalValue, true);
                        }
                        break;
                    // Any other option is copied straight into approvalStatus as the status value,
                    // with no error recorded.
                    default:
                        approvalError = "";
                        approvalStatus = importSettings.MetadataSettings.FolderContentApprovalStatus;
                        break;
                }
                // For every option except Pending, the comment option is applied after the status.
                // FetchFromManifest expands the configured comment as a name template.
                // FromMetadataFile copies the named column from the first row, but only when both
                // the row and the column exist. Any other comment option keeps the comment set
                // above, such as the one read from the file property.
                if (importSettings.MetadataSettings.FolderContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending)
                {
                    switch (importSettings.MetadataSettings.FolderApproverCommentsOption)
                    {
                        case Pelvera.DocKIT.Controls.ApproverCommentOptions.FetchFromManifest:
                            approvalComment = ExpandNameTemplate(importSettings.MetadataSettings.FolderContentApprovalStatusComment, false);
                            break;
                        case Pelvera.DocKIT.Controls.ApproverCommentOptions.FromMetadataFile:
                            if (rows != null && rows.Length != 0 && metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderContentApprovalStatusComment))
                            {
                                approvalComment = rows[0][importSettings.MetadataSettings.FolderContentApprovalStatusComment].ToString();
                            }
                            break;
                    }
                }
                // A fallback runs only when an error remains and the alternate setting differs,
                // ignoring case, from the "no alternate" marker. Its result replaces
                // approvalError. A valid alternate therefore clears the error, and an invalid one
                // leaves SetApprovalStatus's new error text.
                if (approvalError != string.Empty &&
                    !string.Equals(importSettings.MetadataSettings.AlternateFolderContentApprovalStatus, ResourceStrings.NoAlternateValue(), System.StringComparison.InvariantCultureIgnoreCase))
                {
                    approvalError = SetApprovalStatus(importSettings.MetadataSettings.AlternateFolderContentApprovalStatus, true);
                }
                // approvalFailed is true only when content approval is enabled in AppConfig and an
                // error survives the fallback. With approval disabled, errors stay in
                // approvalError but are never flagged.
                approvalFailed = AppConfig.ContentApprovalEnabled && approvalError != string.Empty;
            }

            // SetDateColumns receives the date fields and column names before this method changes
            // any of them, so it sees the values they held on entry.
            SetDateColumns(createdDate, modifiedDate, accessedDate, createdDateColumn, modifiedDateColumn, true);
            datesError = "";
            dateErrors = "";
            fallbackApplied = false;
            if (importSettings != null)
            {
                // As with approval, a non-empty result from BuildDatesMetadata skips all per-date
                // handling. In that case the closing else branch ORs the text into dateFailed and
                // appends it to dateErrors instead.
                datesError = BuildDatesMetadata(false);
            }
            if (datesError == "" && importSettings != null)
            {
                // The created date is handled only when ImportFolderCreatedDate is on. Throughout,
                // DateTime.MinValue marks "no date". The alternate step below tests for it to
                // decide whether a fallback took effect.
                if (importSettings.MetadataSettings.ImportFolderCreatedDate)
                {
                    createdText = "";
                    createdError = "";
                    switch (importSettings.MetadataSettings.FolderCreatedDateOptions)
                    {
                        // Keeping the default sets createdDate to the MinValue marker and records
                        // no error.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DonotUpdateandkeepSharePointDefault:
                            createdDate = System.DateTime.MinValue;
                            break;
                        // A manual date is parsed with the current culture, so the same setting
                        // text can give different dates under different regional settings. If
                        // Parse throws, createdDate keeps the MinValue set just before it, and the
                        // error text quotes the setting value.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.ManuallySpecifiedDate:
                            createdDate = System.DateTime.MinValue;
                            try
                            {
                                createdDate = System.DateTime.Parse(importSettings.MetadataSettings.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                fileCreatedDate = System.DateTime.MinValue;
                                createdError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                    importSettings.MetadataSettings.FolderCreatedDate + ResourceStrings.DateErrorSuffix();
                            }
                            break;
                        // Here the setting text is a key. The original-created key, or any unknown
                        // text, sends createdDate converted to UTC into createdDateUtc; the
                        // original-modified key sends modifiedDate instead. createdDate itself is
                        // left unchanged. In no-source mode there is no original, so createdDate
                        // becomes MinValue and an error is recorded.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.SetasfilesOriginalDate:
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                if (importSettings.MetadataSettings.FolderCreatedDate.Equals(ResourceStrings.OriginalCreatedKey(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    createdDateUtc = createdDate.ToUniversalTime();
                                }
                                else if (importSettings.MetadataSettings.FolderCreatedDate.Equals(ResourceStrings.OriginalModifiedKey(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    createdDateUtc = modifiedDate.ToUniversalTime();
                                }
                                else
                                {
                                    createdDateUtc = createdDate.ToUniversalTime();
                                }
                            }
                            else
                            {
                                createdDate = System.DateTime.MinValue;
                                createdError = ResourceStrings.CreatedDateUnavailable();
                            }
                            break;
                        // Reads the date from the named column of the first row. A missing column
                        // sets an error but still fills the text with the current time. The parse
                        // below may then succeed and set createdDate while the error still stands,
                        // and that error later triggers the alternate step.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FetchFromManifest:
                            createdDate = System.DateTime.MinValue;
                            if (rows != null && rows.Length != 0)
                            {
                                if (metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderCreatedDate))
                                {
                                    createdText = rows[0][importSettings.MetadataSettings.FolderCreatedDate].ToString();
                                }
                                else
                                {
                                    createdText = System.DateTime.Now.ToString();
                                    createdError = ResourceStrings.ColumnPrefix() + importSettings.MetadataSettings.FolderCreatedDate + ResourceStrings.ColumnNotFound();
                                }
                                // The format joins DateFormat, the ResourceStrings separator and
                                // TimeFormat. If the joined text trims to empty, which needs all
                                // three parts to be blank, a culture-dependent Parse is used.
                                // Otherwise ParseExact with the invariant culture must match the
                                // whole cell text, including its time part, or it throws.
                                createdFormat = AppConfig2.DateFormats.DateFormat + ResourceStrings.Separator() + AppConfig2.DateFormats.TimeFormat;
                                // Null, empty or whitespace-only text gets its own error instead
                                // of reaching the parser.
                                createdEmpty = createdText == null || createdText.Trim() == string.Empty;
                                if (!createdEmpty)
                                {
                                    try
                                    {
                                        if (createdFormat.Trim() == "")
                                        {
                                            createdDate = System.DateTime.Parse(createdText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            createdDate = System.DateTime.ParseExact(createdText, createdFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        createdError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                            importSettings.MetadataSettings.FolderCreatedDate + ResourceStrings.DateErrorValueLabel() +
                                            createdText + ResourceStrings.DateErrorSuffix();
                                        createdDate = System.DateTime.MinValue;
                                    }
                                }
                                else
                                {
                                    createdError = ResourceStrings.CreatedDateEmpty();
                                }
                            }
                            else
                            {
                                // No row matched the folder or the root folder, so there is
                                // nothing to read.
                                createdError = ResourceStrings.CreatedDateRowMissing();
                            }
                            break;
                        // Reads the date text from a custom property of the source folder, using
                        // the same format rules as the manifest case. Unlike that case, empty text
                        // with no read error records no error at all. createdDate then stays
                        // MinValue and no alternate is tried.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FetchFromSourceMetadata:
                            createdDate = System.DateTime.MinValue;
                            createdText = "";
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                createdError = ReadCustomProperty(path, importSettings.MetadataSettings.FolderCreatedDate, ref createdText);
                            }
                            else
                            {
                                createdError = ResourceStrings.CreatedDateSourceUnavailable();
                            }
                            sourceCreatedEmpty = createdText == null || createdText.Trim() == string.Empty;
                            if (createdError == string.Empty && !sourceCreatedEmpty)
                            {
                                sourceCreatedFormat = AppConfig2.DateFormats.DateFormat + ResourceStrings.Separator() + AppConfig2.DateFormats.TimeFormat;
                                try
                                {
                                    if (sourceCreatedFormat.Trim() == "")
                                        createdDate = System.DateTime.Parse(createdText, System.Globalization.CultureInfo.CurrentCulture);
                                    else
                                        createdDate = System.DateTime.ParseExact(createdText, sourceCreatedFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                                catch (System.Exception ex)
                                {
                                    createdDate = System.DateTime.MinValue;
                                    createdError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                        importSettings.MetadataSettings.FolderCreatedDate + ResourceStrings.DateErrorValueLabel() +
                                        createdText + ResourceStrings.DateErrorSuffix();
                                }
                            }
                            break;
                    }
                    // Ends any non-empty error with the MessageEnd text unless it already ends
                    // with it, checked on the trimmed text. The alternate or "no alternate"
                    // notices appended next then follow a finished message.
                    if (!string.IsNullOrEmpty(createdError.Trim()) && !createdError.Trim().EndsWith(ResourceStrings.MessageEnd()))
                    {
                        createdError += ResourceStrings.MessageEnd();
                    }
                    if (createdError != string.Empty)
                    {
                        // With an alternate configured, the alternate text is parsed with the
                        // current culture. If that parse fails, the whole error is replaced by the
                        // parse message and createdDate stays MinValue, so no success notice
                        // follows.
                        if (!string.Equals(importSettings.MetadataSettings.AlternateFolderCreatedDate, ResourceStrings.NoAlternateValue(),
                                System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            createdDate = System.DateTime.MinValue;
                            try
                            {
                                createdDate = System.DateTime.Parse(importSettings.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                createdDate = System.DateTime.MinValue;
                                createdError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                    importSettings.MetadataSettings.AlternateFolderCreatedDate + ResourceStrings.DateErrorSuffix();
                            }
                            // The alternate counts as applied only when its parse succeeded. The
                            // "alternate applied" notice is then added to the error text.
                            if (createdDate != System.DateTime.MinValue)
                            {
                                createdError += ResourceStrings.AlternateAppliedPrefix() + importSettings.MetadataSettings.AlternateFolderCreatedDate +
                                    ResourceStrings.AlternateAppliedSuffix();
                                fallbackApplied = true;
                            }
                        }
                        else
                        {
                            // With no alternate, only the notice is appended and the failure
                            // stands.
                            createdError += ResourceStrings.NoAlternateSpecified();
                        }
                    }
                    // A successful fallback sets dateFailed to false outright. Otherwise any
                    // remaining error turns it on, and a true value set earlier is kept by the OR.
                    if (fallbackApplied) { dateFailed = false; }
                    else { dateFailed = dateFailed || createdError != string.Empty; }
                    // Each created-date error text, even an empty one, is passed through
                    // CombinePath into the dateErrors summary.
                    dateErrors = CombinePath(dateErrors, createdError);
                }
                // The modified date repeats the created-date rules with its own settings. It
                // resets fallbackApplied, so a fallback from the created stage cannot mark this
                // stage as recovered. Its dateFailed update follows the same rule, so a fallback
                // here sets dateFailed to false even when the created stage set it to true.
                if (importSettings.MetadataSettings.ImportFolderModifiedDate)
                {
                    modifiedText = "";
                    modifiedError = "";
                    fallbackApplied = false;
                    switch (importSettings.MetadataSettings.FolderModifiedDateOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.DonotUpdateandkeepSharePointDefault:
                            modifiedDate = System.DateTime.MinValue;
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.ManuallySpecifiedDate:
                            modifiedDate = System.DateTime.MinValue;
                            try
                            {
                                modifiedDate = System.DateTime.Parse(importSettings.MetadataSettings.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                modifiedDate = System.DateTime.MinValue;
                                modifiedError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                    importSettings.MetadataSettings.FolderModifiedDate + ResourceStrings.DateErrorSuffix();
                            }
                            break;
                        // Here the original-created key converts createdDate into modifiedDateUtc;
                        // the original-modified key and any unknown text convert modifiedDate.
                        // createdDate is used as the created stage above left it, so if that stage
                        // set it to MinValue, MinValue is converted. In no-source mode an error is
                        // recorded.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.SetasfilesOriginalDate:
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                if (importSettings.MetadataSettings.FolderModifiedDate.Equals(ResourceStrings.OriginalCreatedKey(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    modifiedDateUtc = createdDate.ToUniversalTime();
                                }
                                else if (importSettings.MetadataSettings.FolderModifiedDate.Equals(ResourceStrings.OriginalModifiedKey(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    modifiedDateUtc = modifiedDate.ToUniversalTime();
                                }
                                else
                                {
                                    modifiedDateUtc = modifiedDate.ToUniversalTime();
                                }
                            }
                            else
                            {
                                modifiedError = ResourceStrings.ModifiedDateUnavailable();
                            }
                            break;
                        // Uses the same first-row column lookup, current-time filler for a missing
                        // column, empty check and format rules as the created-date manifest case,
                        // writing modifiedDate and modifiedError.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FetchFromManifest:
                            modifiedDate = System.DateTime.MinValue;
                            if (rows != null && rows.Length != 0)
                            {
                                if (metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderModifiedDate))
                                {
                                    modifiedText = rows[0][importSettings.MetadataSettings.FolderModifiedDate].ToString();
                                }
                                else
                                {
                                    modifiedText = System.DateTime.Now.ToString();
                                    modifiedError = ResourceStrings.ColumnPrefix() + importSettings.MetadataSettings.FolderModifiedDate + ResourceStrings.ColumnNotFound();
                                }
                                modifiedFormat = AppConfig2.DateFormats.DateFormat + ResourceStrings.Separator() + AppConfig2.DateFormats.TimeFormat;
                                modifiedEmpty = modifiedText == null || modifiedText.Trim() == string.Empty;
                                if (!modifiedEmpty)
                                {
                                    try
                                    {
                                        if (modifiedFormat.Trim() == "")
                                        {
                                            modifiedDate = System.DateTime.Parse(modifiedText, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            modifiedDate = System.DateTime.ParseExact(modifiedText, modifiedFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        modifiedError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                            importSettings.MetadataSettings.FolderModifiedDate + ResourceStrings.DateErrorValueLabel() +
                                            modifiedText + ResourceStrings.DateErrorSuffix();
                                        modifiedDate = System.DateTime.MinValue;
                                    }
                                }
                                else
                                {
                                    modifiedError = ResourceStrings.ModifiedDateEmpty();
                                }
                            }
                            else
                            {
                                modifiedError = ResourceStrings.ModifiedDateRowMissing();
                            }
                            break;
                        // Reads the modified date from a custom property of the source folder. As
                        // in the created case, empty text with no read error leaves modifiedDate
                        // at MinValue without any error or alternate.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FetchFromSourceMetadata:
                            modifiedDate = System.DateTime.MinValue;
                            modifiedText = "";
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                modifiedError = ReadCustomProperty(path, importSettings.MetadataSettings.FolderModifiedDate, ref modifiedText);
                            }
                            else
                            {
                                modifiedError = ResourceStrings.ModifiedDateSourceUnavailable();
                            }
                            sourceModifiedEmpty = modifiedText == null || modifiedText.Trim() == string.Empty;
                            if (modifiedError == string.Empty && !sourceModifiedEmpty)
                            {
                                sourceModifiedFormat = AppConfig2.DateFormats.DateFormat + ResourceStrings.Separator() + AppConfig2.DateFormats.TimeFormat;
                                try
                                {
                                    if (sourceModifiedFormat.Trim() == "")
                                    {
                                        modifiedDate = System.DateTime.Parse(modifiedText, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        modifiedDate = System.DateTime.ParseExact(modifiedText, sourceModifiedFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    modifiedDate = System.DateTime.MinValue;
                                    modifiedError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                        importSettings.MetadataSettings.FolderModifiedDate + ResourceStrings.DateErrorValueLabel() +
                                        modifiedText + ResourceStrings.DateErrorSuffix();
                                }
                            }
                            break;
                        // Takes the Created field of the item found through AppConfig.CcdItemKey
                        // and parses it with the invariant culture, assuming and returning UTC. On
                        // a failed parse, TryParse leaves modifiedDate at MinValue and only a log
                        // entry is written. No error text is recorded then, so no alternate is
                        // tried. Only an exception thrown inside the try produces error text.
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.SetasCCDitemscreationdate:
                            ccdDateText = "";
                            ccdKey = null;
                            try
                            {
                                ccdKey = AppConfig.CcdItemKey;
                                if (!System.DateTime.TryParse(item.GetFieldValue(ccdKey, ResourceStrings.CreatedFieldName()),
                                        System.Globalization.CultureInfo.InvariantCulture,
                                        System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal,
                                        out modifiedDate))
                                {
                                    Logging.LogWriter logWriter = Logging.LogManager.GetLogWriter();
                                    logWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CcdDateNotParsed(),
                                        new object[] { ResourceStrings.ItemLabel(), item.DisplayUrl });
                                }
                                else
                                {
                                    // The parsed value is already UTC, so it is copied to
                                    // modifiedDateUtc without conversion.
                                    modifiedDateUtc = modifiedDate;
                                }
                            }
                            catch (System.Exception ex)
                            {
                                modifiedError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                    ccdDateText + ResourceStrings.DateErrorSuffix();
                                modifiedDate = System.DateTime.MinValue;
                            }
                            break;
                    }
                    if (!string.IsNullOrEmpty(modifiedError.Trim()) && !modifiedError.Trim().EndsWith(ResourceStrings.MessageEnd()))
                    {
                        modifiedError += ResourceStrings.MessageEnd();
                    }
                    // Alternate handling matches the created-date step: a current-culture parse,
                    // with success detected by a result other than MinValue, and a "no alternate"
                    // notice otherwise.
                    if (modifiedError != string.Empty)
                    {
                        if (!string.Equals(importSettings.MetadataSettings.AlternateFolderModifiedDate, ResourceStrings.NoAlternateValue(),
                                System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            modifiedDate = System.DateTime.MinValue;
                            try
                            {
                                modifiedDate = System.DateTime.Parse(importSettings.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                modifiedDate = System.DateTime.MinValue;
                                modifiedError = ResourceStrings.DateErrorPrefix() + ex.Message + ResourceStrings.DateErrorSourceLabel() +
                                    importSettings.MetadataSettings.AlternateFolderModifiedDate + ResourceStrings.DateErrorSuffix();
                            }
                            if (modifiedDate != System.DateTime.MinValue)
                            {
                                modifiedError += ResourceStrings.AlternateAppliedPrefix() + importSettings.MetadataSettings.AlternateFolderModifiedDate +
                                    ResourceStrings.AlternateAppliedSuffix();
                                fallbackApplied = true;
                            }
                        }
                        else
                        {
                            modifiedError += ResourceStrings.NoAlternateSpecified();
                        }
                    }
                    if (fallbackApplied) { dateFailed = false; }
                    else
                    {
                        dateFailed = dateFailed || modifiedError != string.Empty;
                    }
                    dateErrors = CombinePath(dateErrors, modifiedError);
                }
            }
            else { dateFailed = dateFailed || datesError != string.Empty; dateErrors = CombinePath(dateErrors, datesError); }

            // The author stage resets userErrors and the shared fallback flag. originalCreatedBy
            // starts empty, so the mapping-file lookups are skipped unless the created-by stage
            // captures a value.
            authorError = "";
            userErrors = "";
            fallbackApplied = false;
            originalCreatedBy = "";
            // BuildAuthorMetadata gates user handling the same way. A non-empty result skips both
            // user stages and is ORed into userFailed and appended to userErrors by the closing
            // else branch.
            if (importSettings != null) { authorError = BuildAuthorMetadata(false); }
            if (authorError == "" && importSettings != null)
            {
                // Most options end by passing createdBy to AppConfig.UserResolver.Resolve. It
                // writes the resolved id to createdById and returns error text, which is empty on
                // success.
                if (importSettings.MetadataSettings.ImportFolderCreatedBy)
                {
                    createdByError = "";
                    switch (importSettings.MetadataSettings.FolderCreatedByOptions)
                    {
                        // Keeping the default empties createdBy and records no error. createdById
                        // is not touched here.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DonotUpdateandkeepSharePointDefault:
                            createdBy = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.ManuallySpecifiedValue:
                            createdBy = importSettings.MetadataSettings.FolderCreatedBy;
                            createdByError = AppConfig.UserResolver.Resolve(createdBy, out createdById);
                            break;
                        // Reads the login from the first row's named column. A missing column or
                        // missing row gives an error without resolving, and createdBy keeps
                        // whatever it held before.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromManifest:
                            if (rows != null && rows.Length != 0)
                            {
                                if (metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderCreatedBy))
                                {
                                    createdBy = rows[0][importSettings.MetadataSettings.FolderCreatedBy].ToString();
                                    createdByError = AppConfig.UserResolver.Resolve(createdBy, out createdById);
                                }
                                else
                                {
                                    createdByError = ResourceStrings.ColumnPrefix() + importSettings.MetadataSettings.FolderCreatedBy + ResourceStrings.ColumnNotFound();
                                }
                            }
                            else
                            {
                                createdByError = ResourceStrings.CreatedByRowMissing();
                            }
                            break;
                        // Reads the login from a custom property of the source folder and resolves
                        // it only if the read succeeded.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromSourceMetadata:
                            if (importMode != ResourceStrings.ModeNoSource()) { createdByError = ReadCustomProperty(path, importSettings.MetadataSettings.FolderCreatedBy, ref createdBy); }
                            else { createdByError = ResourceStrings.CreatedBySourceUnavailable(); }
                            if (createdByError == string.Empty) { createdByError = AppConfig.UserResolver.Resolve(createdBy, out createdById); }
                            break;
                        // Uses the owner of the source directory at path as the login, read
                        // through GetDirectoryOwner, and resolves it only when that read
                        // succeeded.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromSourceMetadataSPID:
                            if (importMode != ResourceStrings.ModeNoSource()) { createdByError = GetDirectoryOwner(path, ref createdBy); }
                            else { createdByError = ResourceStrings.CreatedByOwnerUnavailable(); }
                            if (createdByError == string.Empty) { createdByError = AppConfig.UserResolver.Resolve(createdBy, out createdById); }
                            break;
                    }
                    // originalCreatedBy keeps the value from the chosen source before the
                    // alternate can overwrite createdBy. The user and domain mapping files below
                    // are therefore searched with the source value, not the alternate.
                    originalCreatedBy = createdBy;
                    if (!string.IsNullOrEmpty(createdByError.Trim()) && !createdByError.Trim().EndsWith(ResourceStrings.MessageEnd()))
                    {
                        createdByError += ResourceStrings.MessageEnd();
                    }
                    // Recovery runs as a fixed chain, each step only while no earlier one has
                    // succeeded: the configured alternate, then the user mapping file, then the
                    // domain mapping file. Every step appends its outcome to createdByError. The
                    // final text keeps the original error followed by notices, even when a step
                    // succeeds.
                    if (createdByError != string.Empty)
                    {
                        resolveError = "";
                        // The alternate is used only for the plaintext and source-metadata-column
                        // types, and only when it is not the "no alternate" marker. On a failed
                        // resolve, the resolver's error is appended after a separator.
                        if (importSettings.MetadataSettings.AlternateFolderCreatedByType == Pelvera.DocKIT.Controls.AlternatevlaueType.plaintext ||
                            importSettings.MetadataSettings.AlternateFolderCreatedByType == Pelvera.DocKIT.Controls.AlternatevlaueType.sourcemetadatafilecolumn)
                        {
                            if (!string.Equals(importSettings.MetadataSettings.AlternateFolderCreatedBy, ResourceStrings.NoAlternateValue(),
                                    System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                createdBy = importSettings.MetadataSettings.AlternateFolderCreatedBy;
                                resolveError = AppConfig.UserResolver.Resolve(createdBy, out createdById);
                                if (string.IsNullOrEmpty(resolveError))
                                {
                                    createdByError += ResourceStrings.AlternateAppliedPrefix() + importSettings.MetadataSettings.AlternateFolderCreatedBy + ResourceStrings.AlternateAppliedSuffix();
                                    fallbackApplied = true;
                                }
                                else
                                {
                                    createdByError += ResourceStrings.Separator() + resolveError;
                                }
                            }
                            else
                            {
                                createdByError += ResourceStrings.NoAlternateSpecified();
                            }
                        }
                        if (createdByError != string.Empty && !fallbackApplied)
                        {
                            resolveError = "";
                            // The user mapping file is loaded again for every folder and kept in
                            // the permissionsMapping field. The first entry whose Source equals
                            // the original login, ignoring case, supplies the Destination. With no
                            // match, createdBy becomes empty, nothing is resolved and no text is
                            // added, so the domain step runs next.
                            permissionsMapping = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.UserMappingFile, true, false);
                            if (permissionsMapping != null && !string.IsNullOrEmpty(originalCreatedBy))
                            {
                                usersList = permissionsMapping.PermissionsMapping.UsersList;
                                mappedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in usersList)
                                {
                                    if (string.Equals(userMapping.Source, originalCreatedBy, System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser = userMapping.Destination;
                                        break;
                                    }
                                }
                                createdBy = mappedUser;
                                if (!string.IsNullOrEmpty(createdBy))
                                {
                                    resolveError = AppConfig.UserResolver.Resolve(createdBy, out createdById);
                                    if (string.IsNullOrEmpty(resolveError))
                                    {
                                        createdByError += ResourceStrings.UserMappingAppliedPrefix() + AppConfig2.NtfsOptions.UserMappingFile + ResourceStrings.AlternateAppliedSuffix();
                                        fallbackApplied = true;
                                    }
                                    else
                                    {
                                        createdByError += ResourceStrings.MappingErrorPrefix() + resolveError;
                                    }
                                }
                            }
                        }
                        if (!string.IsNullOrEmpty(createdByError) && !fallbackApplied)
                        {
                            resolveError = "";
                            // The domain mapping file is loaded the same way, and DomainHelper
                            // splits the original login into domain and account. Each entry's
                            // Source is a comma-separated list whose parts are trimmed and
                            // compared ignoring case. For example, a Source of "OLD, LEGACY"
                            // matches a login whose domain is "legacy" through its second part.
                            permissionsMapping = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
                            if (permissionsMapping != null && !string.IsNullOrEmpty(originalCreatedBy))
                            {
                                domainsList = permissionsMapping.PermissionsMapping.DomainsList;
                                mappedDomainUser = string.Empty;
                                new global::Evaluation.DomainContext();
                                domainName = DomainHelper.GetDomain(originalCreatedBy);
                                accountName = DomainHelper.GetAccount(originalCreatedBy);
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in domainsList)
                                {
                                    // The break leaves only the inner loop over one entry's
                                    // domains. The outer loop keeps scanning entries, so a later
                                    // matching entry overwrites the result and the last match
                                    // wins.
                                    sourceDomains = domainMapping.Source.Split(',');
                                    foreach (string sourceDomain in sourceDomains)
                                    {
                                        if (string.Equals(sourceDomain.Trim(), domainName.Trim(), System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // A Destination containing a dot is placed after the
                                            // account, joined by the UPN separator. Any other
                                            // Destination is placed before the account, joined by
                                            // the domain separator.
                                            if (domainMapping.Destination.Contains("."))
                                            {
                                                mappedDomainUser = accountName + ResourceStrings.UpnSeparator() + domainMapping.Destination;
                                            }
                                            else
                                            {
                                                mappedDomainUser = domainMapping.Destination + ResourceStrings.DomainSeparator() + accountName;
                                            }
                                            break;
                                        }
                                    }
                                }
                                createdBy = mappedDomainUser;
                                // As with the user map, a mapped name that resolves counts as a
                                // fallback. A failed resolve appends its error after the
                                // mapping-error prefix. An empty mapped name adds nothing.
                                if (!string.IsNullOrEmpty(createdBy))
                                {
                                    resolveError = AppConfig.UserResolver.Resolve(createdBy, out createdById);
                                    if (string.IsNullOrEmpty(resolveError))
                                    {
                                        createdByError += ResourceStrings.DomainMappingAppliedPrefix() + AppConfig2.NtfsOptions.DomainMappingFile + ResourceStrings.AlternateAppliedSuffix();
                                        fallbackApplied = true;
                                    }
                                    else
                                    {
                                        createdByError += ResourceStrings.MappingErrorPrefix() + resolveError;
                                    }
                                }
                            }
                        }
                    }
                    // Flags and error text change only when an error exists. Inside this branch
                    // the error is non-empty, so userFailed becomes true unless a fallback
                    // succeeded, in which case it is set to false.
                    if (createdByError != string.Empty)
                    {
                        if (fallbackApplied) { userFailed = false; }
                        else { userFailed = hasColumnUpdates || createdByError != string.Empty; }
                        userErrors = CombinePath(userErrors, createdByError);
                    }
                }
                // Modified-by follows the created-by rules with its own settings. It resets
                // fallbackApplied and originalModifiedBy, so nothing carries over from the
                // created-by stage.
                if (importSettings.MetadataSettings.ImportFolderModifiedBy)
                {
                    modifiedByError = "";
                    fallbackApplied = false;
                    originalModifiedBy = "";
                    switch (importSettings.MetadataSettings.FolderModifiedByOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.DonotUpdateandkeepSharePointDefault:
                            modifiedBy = "";
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.ManuallySpecifiedValue:
                            modifiedBy = importSettings.MetadataSettings.FolderModifiedBy;
                            modifiedByError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById);
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromManifest:
                            if (rows != null && rows.Length != 0)
                            {
                                if (metadataTable.Columns.Contains(importSettings.MetadataSettings.FolderModifiedBy))
                                {
                                    modifiedBy = rows[0][importSettings.MetadataSettings.FolderModifiedBy].ToString();
                                    modifiedByError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById);
                                }
                                else
                                {
                                    modifiedByError = ResourceStrings.ColumnPrefix() + importSettings.MetadataSettings.FolderModifiedBy + ResourceStrings.ColumnNotFound();
                                }
                            }
                            else
                            {
                                modifiedByError = ResourceStrings.ModifiedByRowMissing();
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromSourceMetadata:
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                modifiedByError = ReadCustomProperty(path, importSettings.MetadataSettings.FolderModifiedBy, ref modifiedBy);
                            }
                            else { modifiedByError = ResourceStrings.ModifiedBySourceUnavailable(); }
                            if (modifiedByError == string.Empty)
                            { modifiedByError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById); }
                            break;
                        // For the creator option, the Author field value of the item found through
                        // AppConfig.CcdItemKey is stored directly as modifiedById, without
                        // resolving. modifiedBy is left unchanged and no error is recorded, so no
                        // fallback runs.
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.SetCCDitemscreator:
                            modifiedById = item.GetFieldValue(AppConfig.CcdItemKey, ResourceStrings.AuthorFieldName());
                            break;
                        case Pelvera.DocKIT.Controls.SystemUserUpdateOptions.FetchFromSourceMetadataSPID:
                            if (importMode != ResourceStrings.ModeNoSource()) { modifiedByError = GetDirectoryOwner(path, ref modifiedBy); } else { modifiedByError = ResourceStrings.ModifiedByOwnerUnavailable(); }
                            if (modifiedByError == string.Empty)
                            { modifiedByError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById); }
                            break;
                    }
                    // Captures the source value before any alternate overwrites modifiedBy, for
                    // the same reason as originalCreatedBy.
                    originalModifiedBy = modifiedBy;
                    if (!string.IsNullOrEmpty(modifiedByError.Trim()) && !modifiedByError.Trim().EndsWith(ResourceStrings.MessageEnd()))
                    {
                        modifiedByError += ResourceStrings.MessageEnd();
                    }
                    if (modifiedByError != string.Empty)
                    {
                        modifiedResolveError = "";
                        if (importSettings.MetadataSettings.AlternateFolderModifiedByType == Pelvera.DocKIT.Controls.AlternatevlaueType.plaintext ||
                            importSettings.MetadataSettings.AlternateFolderModifiedByType == Pelvera.DocKIT.Controls.AlternatevlaueType.sourcemetadatafilecolumn)
                        {
                            if (!string.Equals(importSettings.MetadataSettings.AlternateFolderModifiedBy, ResourceStrings.NoAlternateValue(),
                                    System.StringComparison.InvariantCultureIgnoreCase))
                            {
                                modifiedBy = importSettings.MetadataSettings.AlternateFolderModifiedBy;
                                modifiedResolveError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById);
                                if (string.IsNullOrEmpty(modifiedResolveError))
                                {
                                    modifiedByError += ResourceStrings.AlternateAppliedPrefix() + importSettings.MetadataSettings.AlternateFolderModifiedBy + ResourceStrings.AlternateAppliedSuffix();
                                    fallbackApplied = true;
                                }
                                else
                                {
                                    modifiedByError += ResourceStrings.Separator() + modifiedResolveError;
                                }
                            }
                            else
                            {
                                modifiedByError += ResourceStrings.NoAlternateSpecified();
                            }
                        }
                        if (modifiedByError != string.Empty && !fallbackApplied)
                        {
                            modifiedResolveError = "";
                            // Same user-map search as for created-by, keyed on the original
                            // modified-by login. The mapped name is resolved only when a matching
                            // entry was found.
                            permissionsMapping = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.UserMappingFile, true, false);
                            if (permissionsMapping != null && !string.IsNullOrEmpty(originalModifiedBy))
                            {
                                modifiedUsersList = permissionsMapping.PermissionsMapping.UsersList;
                                mappedModifiedUser = string.Empty;
                                foreach (Pelvera.DocKIT.Controls.MappingUsers userMapping in modifiedUsersList)
                                {
                                    if (string.Equals(userMapping.Source, originalModifiedBy, System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedModifiedUser = userMapping.Destination;
                                        break;
                                    }
                                }
                                modifiedBy = mappedModifiedUser;
                                if (!string.IsNullOrEmpty(modifiedBy))
                                {
                                    modifiedResolveError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById);
                                    if (string.IsNullOrEmpty(modifiedResolveError))
                                    {
                                        modifiedByError += ResourceStrings.AlternateAppliedPrefix() + AppConfig2.NtfsOptions.UserMappingFile + ResourceStrings.AlternateAppliedSuffix();
                                        fallbackApplied = true;
                                    }
                                    else
                                    {
                                        modifiedByError += ResourceStrings.MappingErrorPrefix() + modifiedResolveError;
                                    }
                                }
                            }
                        }
                        if (!string.IsNullOrEmpty(modifiedByError) && !fallbackApplied)
                        {
                            modifiedResolveError = "";
                            // Same domain-map search as for created-by. Here too the last matching
                            // entry wins, and a dotted Destination is placed after the account.
                            permissionsMapping = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
                            if (permissionsMapping != null && !string.IsNullOrEmpty(originalModifiedBy))
                            {
                                modifiedDomainsList = permissionsMapping.PermissionsMapping.DomainsList;
                                mappedModifiedDomainUser = string.Empty;
                                new global::Evaluation.DomainContext();
                                modifiedDomainName = DomainHelper.GetDomain(originalModifiedBy);
                                modifiedAccountName = DomainHelper.GetAccount(originalModifiedBy);
                                foreach (Pelvera.DocKIT.Controls.MappingDomains domainMapping in modifiedDomainsList)
                                {
                                    modifiedSourceDomains = domainMapping.Source.Split(',');
                                    foreach (string sourceDomain in modifiedSourceDomains)
                                    {
                                        if (string.Equals(sourceDomain.Trim(), modifiedDomainName.Trim(), System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (domainMapping.Destination.Contains("."))
                                            {
                                                mappedModifiedDomainUser = modifiedAccountName + ResourceStrings.UpnSeparator() + domainMapping.Destination;
                                            }
                                            else
                                            {
                                                mappedModifiedDomainUser = domainMapping.Destination + ResourceStrings.DomainSeparator() + modifiedAccountName;
                                            }
                                            break;
                                        }
                                    }
                                }
                                modifiedBy = mappedModifiedDomainUser;
                                if (!string.IsNullOrEmpty(modifiedBy))
                                {
                                    modifiedResolveError = AppConfig.UserResolver.Resolve(modifiedBy, out modifiedById);
                                    if (string.IsNullOrEmpty(modifiedResolveError))
                                    {
                                        modifiedByError += ResourceStrings.DomainMappingAppliedPrefix() + AppConfig2.NtfsOptions.DomainMappingFile + ResourceStrings.AlternateAppliedSuffix();
                                        fallbackApplied = true;
                                    }
                                    else
                                    {
                                        modifiedByError += ResourceStrings.MappingErrorPrefix() + modifiedResolveError;
                                    }
                                }
                            }
                        }
                    }
                    if (modifiedByError != string.Empty)
                    {
                        // A remaining error is ORed into userFailed, so a failure flagged earlier
                        // is kept. A successful fallback still sets the flag to false.
                        if (fallbackApplied) { userFailed = false; } else { userFailed = userFailed || modifiedByError != string.Empty; }
                        userErrors = CombinePath(userErrors, modifiedByError);
                    }
                }
            }
            else { userFailed = userFailed || authorError != string.Empty; userErrors = CombinePath(userErrors, authorError); }

            // Runs when importMode ends with the no-source mode text, or when a content-type
            // option other than "none" is set. The column-value building below sits inside this
            // same condition. With the "none" option in any other mode, no column values are built
            // for the folder.
            if ((importMode != null && importMode.EndsWith(ResourceStrings.ModeNoSource())) ||
                (importSettings != null &&
                 importSettings.MetadataSettings.FolderContentTypeOption != Pelvera.DocKIT.Controls.ContentTypeOptions.NoexistingSharePointcontenttypeisappliedtothesefolders))
            {
                contentTypeSetting = "";
                sourceContentType = "";
                fallbackApplied = false;
                if (importSettings != null)
                {
                    // contentTypeSetting holds a content type name for the user-input option and a
                    // column or property name for the other options.
                    contentTypeSetting = importSettings.MetadataSettings.FolderContentType;
                    switch (importSettings.MetadataSettings.FolderContentTypeOption)
                    {
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.NoexistingSharePointcontenttypeisappliedtothesefolders:
                            contentType = null;
                            break;
                        // ResolveFolderItem is given the content type name and returns text that
                        // the steps below treat as an error when non-empty. That text is also
                        // added to columnValues through CombinePath.
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.UserinputContentTypeForAllFolders:
                            contentTypeResult = ResolveFolderItem(item, contentTypeSetting);
                            columnValues = CombinePath(columnValues, contentTypeResult);
                            break;
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.FetchFromManifest:
                            if (rows != null && rows.Length != 0)
                            {
                                if (metadataTable.Columns.Contains(contentTypeSetting))
                                {
                                    contentTypeResult = ResolveFolderItem(item, rows[0][contentTypeSetting].ToString());
                                }
                                else
                                {
                                    contentTypeResult = ResourceStrings.ColumnPrefix() + contentTypeSetting + ResourceStrings.ColumnNotFound();
                                }
                            }
                            else
                            {
                                contentType = null;
                            }
                            contentTypeResult = ResourceStrings.ContentTypeFromMetadataUnsupported();
                            break;
                        // Reads the content type name from a custom property of the source folder
                        // and resolves it only when the read succeeded. Otherwise contentType is
                        // cleared.
                        case Pelvera.DocKIT.Controls.ContentTypeOptions.FetchFromSourceMetadata:
                            if (importMode != ResourceStrings.ModeNoSource())
                            {
                                contentTypeResult = ReadCustomProperty(path, contentTypeSetting, ref sourceContentType);
                            }
                            else
                            {
                                contentTypeResult = ResourceStrings.ContentTypeSourceUnavailable();
                            }
                            if (contentTypeResult == string.Empty)
                            {
                                contentTypeResult = ResolveFolderItem(item, sourceContentType);
                            }
                            else
                            {
                                contentType = null;
                            }
                            break;
                    }
                    // contentTypeResult is a field. For the "none" option, reachable only through
                    // the no-source part of the outer condition, the switch does not assign it and
                    // it keeps its previous value.
                    if (!string.IsNullOrEmpty(contentTypeResult.Trim()) && !contentTypeResult.Trim().EndsWith(ResourceStrings.MessageEnd()))
                    {
                        contentTypeResult += ResourceStrings.MessageEnd();
                    }
                    // The fallback resolves the alternate content type. An empty result from
                    // ResolveFolderItem counts as success and adds a notice; otherwise the
                    // returned text is appended.
                    if (contentTypeResult != string.Empty)
                    {
                        if (!string.Equals(importSettings.MetadataSettings.AlternateFolderContentType, ResourceStrings.NoAlternateValue(),
                                System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            string alternateContentTypeResult = ResolveFolderItem(item, importSettings.MetadataSettings.AlternateFolderContentType);
                            if (string.IsNullOrEmpty(alternateContentTypeResult))
                            {
                                contentTypeResult += ResourceStrings.AlternateAppliedPrefix() + importSettings.MetadataSettings.AlternateFolderContentType + ResourceStrings.AlternateAppliedSuffix();
                                fallbackApplied = true;
                            }
                            else
                            {
                                contentTypeResult += alternateContentTypeResult;
                            }
                        }
                        else
                        {
                            contentTypeResult += ResourceStrings.NoAlternateSpecified();
                        }
                        // contentTypeFailed is assigned, not ORed, and only when there was an
                        // error. A run without an error leaves the flag as it was.
                        if (fallbackApplied) { contentTypeFailed = false; }
                        else { contentTypeFailed = contentTypeResult != string.Empty; }
                    }
                }
                // When a row exists, the current columnValues is saved; it may hold the content
                // type text from above. The first row is then stored in metadataRow and copied
                // with CopyRowItems, and BuildColumnValues rebuilds columnValues. CombinePath
                // appends the saved text after the new values, and hasColumnUpdates records
                // whether anything was produced.
                if (rows != null && rows.Length != 0)
                {
                    previousColumnValues = columnValues;
                    hasMetadata = true;
                    metadataRow = rows[0];
                    CopyRowItems(metadataRow);
                    columnValues = BuildColumnValues(item, metadataRow, out valuesChanged);
                    columnValues = CombinePath(columnValues, previousColumnValues);
                    hasColumnUpdates = columnValues != string.Empty;
                }
                else if (metadataTable != null)
                {
                    // A table exists but no row matched this folder or the root, so hasMetadata is
                    // cleared and hasColumnUpdates is forced on. With no table at all, both flags
                    // keep their earlier values.
                    hasMetadata = false;
                    hasColumnUpdates = true;
                }
                // The column mapping is scanned for at least one column of the static type,
                // stopping at the first one. Each column type below gets its own scan.
                hasPlainColumns = false;
                if (importSettings != null)
                {
                    foreach (Pelvera.DocKIT.Controls.MappingColumns column in importSettings.ColumnMapping.Columns)
                    {
                        if (string.Equals(column.type, ResourceStrings.ColumnTypeStatic(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            hasPlainColumns = true;
                            break;
                        }
                    }
                }
                if (hasPlainColumns)
                {
                    // Static values are built even without a row, with a null row passed in.
                    // Unlike the CombinePath calls above, the result is joined by plain
                    // concatenation. valuesChanged is overwritten by each builder call, so after
                    // the method it reflects only the last builder that ran.
                    plainRow = null;
                    if (rows != null && rows.Length != 0) { plainRow = rows[0]; }
                    plainValues = null;
                    plainValues = BuildPlainColumnValues(item, false, plainRow, out valuesChanged);
                    columnValues += plainValues;
                    // hasColumnUpdates is ORed with a test of the whole columnValues, so earlier
                    // text alone keeps it on even when this call adds nothing.
                    hasColumnUpdates = hasColumnUpdates || columnValues != string.Empty;
                }
                hasTemplatedColumns = false;
                if (importSettings != null)
                {
                    foreach (Pelvera.DocKIT.Controls.MappingColumns column in importSettings.ColumnMapping.Columns)
                    {
                        if (string.Equals(column.type, ResourceStrings.ColumnTypeTemplate(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            hasTemplatedColumns = true;
                            break;
                        }
                    }
                }
                if (hasTemplatedColumns)
                {
                    templatedRow = null;
                    if (rows != null && rows.Length != 0) { templatedRow = rows[0]; }
                    templatedValues = null;
                    // Templated values are built like static ones, with an optional first row, but
                    // also receive the source path.
                    templatedValues = BuildTemplatedColumnValues(item, false, templatedRow, out valuesChanged, path);
                    columnValues += templatedValues;
                    hasColumnUpdates = hasColumnUpdates || columnValues != string.Empty;
                }
                hasMappedColumns = false;
                if (importSettings != null)
                {
                    foreach (Pelvera.DocKIT.Controls.MappingColumns column in importSettings.ColumnMapping.Columns)
                    {
                        if (string.Equals(column.type, ResourceStrings.ColumnTypeMapped(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            hasMappedColumns = true;
                            break;
                        }
                    }
                }
                if (hasMappedColumns)
                {
                    mappedValues = null;
                    // Mapped values are built only when importMode is not exactly the no-source
                    // text; otherwise a message is appended in their place. The outer condition
                    // used EndsWith, so a mode that only ends with that text still builds mapped
                    // values here.
                    if (importMode != ResourceStrings.ModeNoSource()) { mappedValues = MapColumnsToValues(item, out valuesChanged); }
                    else { mappedValues = ResourceStrings.MappedColumnsUnavailable(); }
                    columnValues += mappedValues;
                    hasColumnUpdates = hasColumnUpdates || columnValues != string.Empty;
                }
            }
        }
    }
}
