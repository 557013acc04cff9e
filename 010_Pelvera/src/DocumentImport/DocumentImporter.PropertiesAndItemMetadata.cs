/*
 * Reads OLE summary and custom properties from a local file and maps them onto document columns.
 * It also resolves which field option applies to a file or folder, sets the approval state, and
 * pushes approval, system dates and users to the server through ListService.
 * ReadDocumentProperties walks every mapped column, converts the matching summary property to
 * text, applies it with a default-value fallback, and collects required-value errors.
 * ResolveFileItem, ResolveFolderItem and ApplyFolderMapping set the shared CurrentOption, which
 * ReadDocumentProperties uses to decide which fields report missing values, so they need to run
 * before it. SetApprovalStatus fills the shared ApprovalStatus that the metadata and approval
 * methods send.
 */
using System;
using Evaluation;
using Microsoft.SharePoint.Client;
using System.Text;
using System.Collections.Specialized;
using BdcFields;
using Pelvera.Dockit.Importing.DocKITListManagement12;

namespace DocumentImport
{
    public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
    {
        /// <summary>
        /// Returns every problem found as one concatenated message, or an empty string when there
        /// are none. It sets hasMissingValues when a required top-level field ends up with no
        /// mapped value. OLE properties are opened only when ReadOleProperties is set; otherwise
        /// PropertiesOpened is cleared and properties stays null.
        /// </summary>
        private string ReadDocumentProperties(RemoteDocument document, string filePath, out bool hasMissingValues)
        {
            DSOFile._OleDocumentProperties properties = null;
            // errors collects messages from every column and from the catch blocks; a length of
            // zero at the end is what makes the method return an empty string.
            System.Text.StringBuilder errors = new StringBuilder();
            hasMissingValues = false;
            // context names this caller for the open helpers and, through CloseContextFormat
            // together with the file path, for every close call in this method.
            string context = Resources.ResourceStrings.ReadPropertiesSource();
            try
            {
                if (ReadOleProperties)
                {
                    // Opening as a plain OLE file is tried first. If that fails, the properties
                    // reference from the first attempt is closed before the document-level open
                    // reuses it. PropertiesOpened is shared member state that records which
                    // outcome happened.
                    if (TryOpenOleFile(filePath, context, ref properties))
                    {
                        PropertiesOpened = true;
                    }
                    else
                    {
                        CloseDocumentProperties(properties, string.Format(Resources.ResourceStrings.CloseContextFormat(), context, filePath));
                        PropertiesOpened = TryOpenOleDocument(filePath, context, ref properties);
                    }
                }
                else
                {
                    PropertiesOpened = false;
                }
                // value, mappedValue and field are declared outside the loop and carry over
                // between columns; each matched column resets value, and mappedValue is reset
                // before each apply.
                string value = "";
                string mappedValue = "";
                BdcField field = null;
                // Readability of the summary properties is checked once per file, not per column.
                // When it is false, every mapped column gets an empty value and goes straight to
                // the default-value fallback.
                bool hasSummary = HasReadableSummaryProperties(properties);
                // For each mapped column, every entry in the column mapping settings is scanned,
                // so two metadata-type mappings to the same destination are both processed, in
                // settings order.
                foreach (string column in MappedColumns)
                {
                    string source = null;
                    foreach (Pelvera.DocKIT.Controls.MappingColumns mapping in Settings.ColumnMapping.Columns)
                    {
                        // Only mappings of the metadata column type are used here; mappings of
                        // other types for the same destination are ignored by this method.
                        if ((string.Equals(mapping.Destination, column, StringComparison.InvariantCultureIgnoreCase)) && (string.Equals(mapping.type, Resources.ResourceStrings.MetadataColumnType(), StringComparison.InvariantCultureIgnoreCase)))
                        {
                            source = mapping.Source;
                            // The column name is trimmed for the registry lookup but compared
                            // untrimmed with mapping.Destination above. A column with no registry
                            // field is skipped silently, with no value applied and no error added.
                            if (ColumnRegistry.FieldsByName.ContainsKey(column.Trim()))
                            {
                                string error = string.Empty;
                                field = ColumnRegistry.FieldsByName[column.Trim()];
                                value = "";
                                if (hasSummary)
                                {
                                    // A failure while reading a single property is only logged as
                                    // a warning. value stays empty, and the
                                    // column is still applied.
                                    try
                                    {
                                        // If source matches none of these names, value is not
                                        // assigned here and stays empty.
                                        if (source == Resources.ResourceStrings.SummaryApplicationName())
                                        {
                                            value = properties.SummaryProperties.ApplicationName;
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryByteCount())
                                        {
                                            value = properties.SummaryProperties.ByteCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryCharacterCount())
                                        {
                                            value = properties.SummaryProperties.CharacterCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryCharacterCountWithSpaces())
                                        {
                                            value = properties.SummaryProperties.CharacterCountWithSpaces.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryDateCreated())
                                        {
                                            // Date properties are null-checked before ToString; a
                                            // null date leaves the value empty, so the default
                                            // fallback below can take over.
                                            if (properties.SummaryProperties.DateCreated != null)
                                            {
                                                value = properties.SummaryProperties.DateCreated.ToString();
                                            }
                                            else
                                            {
                                                value = "";
                                            }
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryDateLastPrinted())
                                        {
                                            if (properties.SummaryProperties.DateLastPrinted != null)
                                            {
                                                value = properties.SummaryProperties.DateLastPrinted.ToString();
                                            }
                                            else
                                            {
                                                value = "";
                                            }
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryDateLastSaved())
                                        {
                                            if (properties.SummaryProperties.DateLastSaved != null)
                                            {
                                                value = properties.SummaryProperties.DateLastSaved.ToString();
                                            }
                                            else
                                            {
                                                value = "";
                                            }
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryHiddenSlideCount())
                                        {
                                            value = properties.SummaryProperties.HiddenSlideCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryLastSavedBy())
                                        {
                                            value = properties.SummaryProperties.LastSavedBy;
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryLineCount())
                                        {
                                            value = properties.SummaryProperties.LineCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryMultimediaClipCount())
                                        {
                                            value = properties.SummaryProperties.MultimediaClipCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryNoteCount())
                                        {
                                            value = properties.SummaryProperties.NoteCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryPageCount())
                                        {
                                            value = properties.SummaryProperties.PageCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryParagraphCount())
                                        {
                                            value = properties.SummaryProperties.ParagraphCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryPresentationFormat())
                                        {
                                            value = properties.SummaryProperties.PresentationFormat;
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryRevisionNumber())
                                        {
                                            value = properties.SummaryProperties.RevisionNumber;
                                        }
                                        else if (source == Resources.ResourceStrings.SummarySharedDocument())
                                        {
                                            bool shared = properties.SummaryProperties.SharedDocument;
                                            value = shared.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummarySlideCount())
                                        {
                                            int slideCount = properties.SummaryProperties.SlideCount;
                                            value = slideCount.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryTemplate())
                                        {
                                            value = properties.SummaryProperties.Template;
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryThumbnail())
                                        {
                                            if (properties.SummaryProperties.Thumbnail != null)
                                            {
                                                value = properties.SummaryProperties.Thumbnail.ToString();
                                            }
                                            else
                                            {
                                                value = "";
                                            }
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryTotalEditTime())
                                        {
                                            int editTime = properties.SummaryProperties.TotalEditTime;
                                            value = editTime.ToString();
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryVersion())
                                        {
                                            value = properties.SummaryProperties.Version;
                                        }
                                        else if (source == Resources.ResourceStrings.SummaryWordCount())
                                        {
                                            int wordCount = properties.SummaryProperties.WordCount;
                                            value = wordCount.ToString();
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        // The exception text reaches only the log; nothing is
                                        // added to errors, so a failing property read does not
                                        // make the method return a message.
                                        Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogWarning(), Resources.ResourceStrings.ReadPropertiesSource(), ex.Message);
                                    }

                                }
                                else
                                {
                                    // Without readable summary properties nothing is read, but the
                                    // empty value still goes through apply, the default fallback
                                    // and the required-value checks.
                                    value = "";
                                    mappedValue = "";
                                }
                                // String-typed summary properties can come back null. Normalizing
                                // to empty keeps the string calls below from throwing on value and
                                // routes the column to the default fallback.
                                if (value == null)
                                {
                                    value = "";
                                }
                                mappedValue = "";
                                // ApplyFieldValue returns error text, with a non-empty return
                                // treated as failure, and outputs the value as mapped onto the
                                // field. mappedValue, not value, is what the required-value checks
                                // below inspect.
                                error = document.ApplyFieldValue(field, value, out mappedValue);
                                // The default is used when the first apply reported an error or
                                // the source yielded nothing, unless the mapping's default equals
                                // the no-default marker (compared case-insensitively). Example:
                                // source empty and DefaultValue "Unknown", so value becomes
                                // "Unknown" and is applied again. The error from this second apply
                                // replaces the first.
                                if ((!string.IsNullOrEmpty(error)) || ((string.IsNullOrEmpty(value))))
                                {
                                    if (!(string.Equals(mapping.DefaultValue, Resources.ResourceStrings.NoDefaultValue(), StringComparison.InvariantCultureIgnoreCase)))
                                    {
                                        value = mapping.DefaultValue;
                                        error = (document.ApplyFieldValue(field, value, out mappedValue));
                                    }
                                }
                                // reportMappingErrors limits required-value reporting. With no
                                // resolved option every field is checked; with an option, only
                                // fields whose names appear in CurrentOption.Values are checked.
                                bool reportMappingErrors = false;
                                if (CurrentOption == null)
                                {
                                    reportMappingErrors = true;
                                }
                                else
                                {
                                    reportMappingErrors = CurrentOption.Values.Contains(field.Name);
                                }

                                bool choicesHandled = false;
                                if ((((field.Kind == Resources.ResourceStrings.ChoiceKind()) || ((field.Kind == Resources.ResourceStrings.MultiChoiceKind())))))
                                {
                                    // Choice fields are processed only when the registry holds a
                                    // choice list for them. Otherwise they fall through, and
                                    // because both choice kinds are also in the exempt list below,
                                    // they get no required-value check at all.
                                    if (ColumnRegistry.FieldChoices.ContainsKey(field))
                                    {
                                        choicesHandled = true;
                                        System.Collections.Specialized.StringCollection choices = ColumnRegistry.FieldChoices[field];
                                        string[] values = null;
                                        // A value wrapped in quote marks at both ends is split by
                                        // SplitQuoted; anything else is split on semicolons, so
                                        // "A;B" yields the two items "A" and "B".
                                        if ((value.StartsWith(Resources.ResourceStrings.QuoteMark())) && (value.EndsWith(Resources.ResourceStrings.QuoteMark())))
                                        {
                                            values = ListValueSplitter.FieldNameEncoder.SplitQuoted(value);
                                        }
                                        else
                                        {
                                            values = value.Split(new char[] { ';' });
                                        }
                                        // Each item that TryMatchValue does not match is added to
                                        // the choice list held in ColumnRegistry, so later columns
                                        // and later files see it as known. The text added is
                                        // TryMatchValue's out value, trimmed, not the raw item.
                                        foreach (string item in values)
                                        {
                                            string matched = string.Empty;
                                            if (!BdcField.TryMatchValue(choices, item, out matched))
                                            {
                                                choices.Add(matched.Trim());
                                            }
                                        }
                                        if (reportMappingErrors)
                                        {
                                            // A field counts as required when no option is
                                            // resolved and the field is enabled, or whenever an
                                            // option is resolved. Only fields with an empty
                                            // ParentName are checked. Quote marks are stripped
                                            // before the emptiness test, so a mapped value made
                                            // only of quote marks and spaces counts as missing.
                                            bool isRequired = (CurrentOption == null) ? field.IsEnabled : true;
                                            if ((isRequired) && (field.ParentName == string.Empty) && (mappedValue.Replace(Resources.ResourceStrings.QuoteMark(), "").Trim() == string.Empty))
                                            {
                                                hasMissingValues = true;
                                                errors.Append(Resources.ResourceStrings.MessagePrefix() + field.Title + Resources.ResourceStrings.RequiredValueSuffix());
                                            }
                                        }
                                    }
                                }

                                // Non-choice fields get the required-value check unless their kind
                                // is one of the listed kinds. ChoiceKind and MultiChoiceKind are
                                // in that list too, so this block never runs for choice fields,
                                // handled or not. Here mappedValue must be exactly empty;
                                // whitespace counts as present.
                                if (!choicesHandled && !((field.Kind == Resources.ResourceStrings.ExemptKind1()) || (field.Kind == Resources.ResourceStrings.ExemptKind2()) || (field.Kind == Resources.ResourceStrings.ExemptKind3()) || (field.Kind == Resources.ResourceStrings.ChoiceKind()) || (field.Kind == Resources.ResourceStrings.MultiChoiceKind()) || (field.Kind == Resources.ResourceStrings.ExemptKind4()) || (field.Kind == Resources.ResourceStrings.ExemptKind5()) || (field.Kind == Resources.ResourceStrings.ExemptKind6()) || (field.Kind == Resources.ResourceStrings.ExemptKind7())))
                                {
                                    if (reportMappingErrors)
                                    {
                                        bool isRequiredField = ((CurrentOption == null) ? field.IsEnabled : true);
                                        if ((isRequiredField && field.ParentName == string.Empty && mappedValue == string.Empty))
                                        {
                                            hasMissingValues = true;
                                            errors.Append(Resources.ResourceStrings.MessagePrefix() + field.Title + Resources.ResourceStrings.RequiredValueSuffix());
                                        }
                                    }
                                }
                                // An apply error is appended with a separator whether or not
                                // reportMappingErrors is set. The required check here only sets
                                // hasMissingValues and adds no second message, though the check
                                // above may already have added one for the same field.
                                if (error != string.Empty)
                                {

                                    errors.Append(error + Resources.ResourceStrings.ErrorSeparator());
                                    if ((reportMappingErrors))
                                    {
                                        bool required = ((CurrentOption == null) ? field.IsEnabled : true);
                                        if ((required && field.ParentName == string.Empty && mappedValue == string.Empty))
                                        {
                                            hasMissingValues = true;
                                        }
                                    }
                                }
                            }
                        }
                    }

                }
            }
            catch (System.Runtime.InteropServices.COMException ex)
            {
                // A COM failure anywhere in opening or reading stops the remaining columns. The
                // file path and exception text are added to the returned message, and the COM
                // error code, source and target site are logged.
                errors.Append(Resources.ResourceStrings.MessagePrefix() + filePath + Resources.ResourceStrings.ReadErrorSuffix());
                errors.Append(ex.Message);
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ReadPropertiesComSource(), ex.Message, filePath, ex.ErrorCode, ex.Source, ex.TargetSite);
            }
            catch (System.Exception ex)
            {
                // Any other exception also stops the loop; here the whole accumulated message,
                // including errors from earlier columns, is what gets logged.
                errors.Append(Resources.ResourceStrings.MessagePrefix() + filePath + Resources.ResourceStrings.ReadErrorSuffix());
                errors.Append(ex.Message);
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ReadPropertiesSource(), errors.ToString());
            }
            finally
            {
                // Runs on success and on failure, so the properties are closed even when reading
                // threw; properties may still be null here if opening was skipped.
                CloseDocumentProperties(properties, string.Format(Resources.ResourceStrings.CloseContextFormat(), context, filePath));
            }
            if (errors.Length == 0)
            {
                return string.Empty;
            }
            else
                return errors.ToString();
        }
        /// <summary>
        /// Finds the first configured field option whose Name matches optionName case-insensitively
        /// after optionName is trimmed. It makes that option CurrentOption and writes its Name and
        /// Label into the document's option-name and option-label fields. Returns an empty string
        /// on success, or a message when the option is unknown or is a folder type.
        /// </summary>
        private string ResolveFileItem(RemoteDocument document, string optionName)
        {
            string message = "";
            string mapped = "";
            try
            {
                // CurrentOption is cleared first so an earlier item's option does not survive into
                // this one when no match is found.
                CurrentOption = null;
                foreach (FieldOption option in AppConfig.FieldOptions)
                {
                    if (string.Compare(option.Name, optionName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                    {
                        CurrentOption = option;
                        // An option whose label starts with the folder prefix is rejected for
                        // files, but CurrentOption stays set to it. Later required-value checks in
                        // ReadDocumentProperties therefore still use its Values.
                        if (!(CurrentOption.Label.StartsWith(Resources.ResourceStrings.FolderContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase)))
                        {
                            document.ApplyFieldValue(ColumnRegistry.OptionNameField, CurrentOption.Name, out mapped);
                            document.ApplyFieldValue(ColumnRegistry.OptionLabelField, CurrentOption.Label, out mapped);
                            break;
                        }
                        else
                        {
                            message = string.Format(Resources.ResourceStrings.FolderTypeForFileFormat(), optionName);
                            break;
                        }
                    }
                }
                if (CurrentOption == null)
                {
                    message = string.Format(Resources.ResourceStrings.UnknownOptionFormat(), optionName);
                }
                return message;
            }
            catch (System.Exception ex)
            {
                // On any exception, including a null optionName failing at Trim, the error is
                // logged and an empty string is returned, so the caller sees no message.
                // CurrentOption keeps whatever was set before the failure.
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ResolveFileItemSource(), ex.Message);
            }
            return "";
        }
        /// <summary>
        /// Folder counterpart of ResolveFileItem. The lookup is the same, but the option must be a
        /// folder type, its Name and Label go through MapFieldValue on the item, and a file-type
        /// option produces the FileTypeForFolderFormat message.
        /// </summary>
        private string ResolveFolderItem(SharePointItem item, string optionName)
        {
            string message = "";
            string mapped = "";
            try
            {
                CurrentOption = null;
                foreach (FieldOption option in AppConfig.FieldOptions)
                {
                    if (string.Compare(option.Name, optionName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                    {
                        CurrentOption = option;
                        if (CurrentOption.Label.StartsWith(Resources.ResourceStrings.FolderContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            item.MapFieldValue(ColumnRegistry.OptionNameField, CurrentOption.Name, out mapped);
                            item.MapFieldValue(ColumnRegistry.OptionLabelField, CurrentOption.Label, out mapped);
                            break;
                        }
                        else
                        {
                            message = string.Format(Resources.ResourceStrings.FileTypeForFolderFormat(), optionName);
                            break;
                        }
                    }
                }
                if (CurrentOption == null)
                {
                    message = string.Format(Resources.ResourceStrings.UnknownOptionFormat(), optionName);
                }
                return message;
            }
            catch (System.Exception ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ResolveFolderItemSource(), ex.Message);
            }
            return "";
        }
        /// <summary>
        /// Selects the first option whose label starts with the folder prefix, ignoring names, and
        /// writes its Name and Label onto the folder item. message is never filled, so the result
        /// is empty whether or not a folder option exists; when none exists, CurrentOption is left
        /// null.
        /// </summary>
        private string ApplyFolderMapping(SharePointItem item)
        {
            string message = "";
            string mapped = "";
            try
            {
                CurrentOption = null;
                foreach (FieldOption option in AppConfig.FieldOptions)
                {
                    if (option.Label.StartsWith(Resources.ResourceStrings.FolderContentTypePrefix(), true, System.Globalization.CultureInfo.InvariantCulture))
                    {
                        CurrentOption = option;
                        item.MapFieldValue(ColumnRegistry.OptionNameField, CurrentOption.Name, out mapped);
                        item.MapFieldValue(ColumnRegistry.OptionLabelField, CurrentOption.Label, out mapped);
                        break;
                    }
                }
                return message;
            }
            catch (System.Exception ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ApplyFolderMappingSource(), ex.Message);
            }
            return "";
        }
        /// <summary>
        /// Translates a status text into ApprovalStatus and returns a message only for text that
        /// matches none of the known statuses.
        /// </summary>
        private string SetApprovalStatus(string status, bool isPublished)
        {
            string message = "";
            try
            {
                // The default is set before the status text is examined: Pending, or Draft when
                // the item is not published and DraftByDefault is on. An unknown status returns a
                // message but leaves this default in place. Example: isPublished false,
                // DraftByDefault true and an unrecognized status give Draft plus an unknown-status
                // message. A status equal to StatusApproved apart from case and surrounding spaces
                // gives Approved.
                ApprovalStatus = SPContentApprovalStatusType.Pending;
                if (!isPublished)
                {
                    if (AppConfig.DraftByDefault)
                    {
                        ApprovalStatus = SPContentApprovalStatusType.Draft;
                    }
                }
                if (string.Compare(Resources.ResourceStrings.StatusApproved(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    ApprovalStatus = SPContentApprovalStatusType.Approved;
                }
                else if (string.Compare(Resources.ResourceStrings.StatusRejected(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    ApprovalStatus = SPContentApprovalStatusType.Denied;
                }
                else if (string.Compare(Resources.ResourceStrings.StatusPending(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    ApprovalStatus = SPContentApprovalStatusType.Pending;
                }
                else if (string.Compare(Resources.ResourceStrings.StatusDraft(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    ApprovalStatus = SPContentApprovalStatusType.Draft;
                }
                else if (string.Compare(Resources.ResourceStrings.StatusScheduled(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                {
                    ApprovalStatus = SPContentApprovalStatusType.Scheduled;
                }
                else
                {
                    message = string.Format(Resources.ResourceStrings.UnknownStatusFormat(), status);
                }
            }
            catch (System.Exception ex)
            {
                // A null status throws at Trim; the exception is logged and an empty message is
                // returned, with ApprovalStatus already holding the default.
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.SetApprovalStatusSource(), ex.Message);
            }
            return message;
        }
        /// <summary>
        /// Uploads the document's metadata item and sets its permissions, returning false if
        /// preparation, upload or permissions fail. For a resumed run with a positive RowId, or
        /// when neither ReadOleProperties with IsFinished nor AlwaysImportMetadata holds, nothing
        /// is done and true is returned.
        /// </summary>
        private bool ImportFileMetadata(RemoteDocument document)
        {
            bool result = true;
            if ((IsResumed && RowId > 0))
            {
            }
            else
            {
                if (((ReadOleProperties) && (IsFinished)) || (AppConfig.AlwaysImportMetadata))
                {
                    // canRollback is cleared when the document is already checked out on entry, so
                    // TryRollbackFolder is only called after this call ran the preparation itself.
                    // Status, error and info are snapshotted so the finally block below can
                    // restore them.
                    bool canRollback = true;
                    int savedStatus = CurrentStatus;
                    string savedError = CurrentError;
                    string savedInfo = CurrentInfo;
                    try
                    {
                        if (!(document.IsCheckedOut))
                        {
                            // CurrentError is saved and restored around TryPrepareFolder, so any
                            // error text it writes is dropped and only its boolean result is kept.
                            savedError = CurrentError;
                            result = TryPrepareFolder(document);
                            CurrentError = savedError;
                            document.ResetStatus();
                        }
                        else
                        {
                            canRollback = false;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        result = false;
                        Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.PrepareFolderSource(), ex.Message);
                    }
                    // The upload runs only when IsCheckedOut is true at this point, whether it was
                    // true on entry or after preparation; otherwise result reflects only the
                    // preparation step.
                    if (document.IsCheckedOut)
                    {
                        try
                        {
                            string itemType = Resources.ResourceStrings.NoValue();
                            string itemInfo = Resources.ResourceStrings.NoValue();
                            bool permissionsSet = true;
                            // The snapshot is taken again after preparation, so the finally block
                            // restores the state as it stood just before upload.
                            savedStatus = CurrentStatus;
                            savedInfo = CurrentInfo;
                            savedError = CurrentError;
                            if (TryUploadItem(document, out itemType, out itemInfo))
                            {
                                // When the first upload leaves unresolved fields, each one whose
                                // Name appears among the request header keys gets the header
                                // value, prefixed with HeaderValuePrefix, stored as metadata under
                                // the encoded field name. The upload then runs once more. A failed
                                // retry is only logged as information and does not change result.
                                if (document.UnresolvedFields.Count > 0)
                                {
                                    NameValueCollection headers = document.GetRequestHeaders();
                                    if (headers != null)
                                    {
                                        if (headers.Count > 0)
                                        {
                                            string[] keys = headers.AllKeys;
                                            foreach (BdcField field in document.UnresolvedFields)
                                            {
                                                // Array.IndexOf uses default string equality, so the
                                                // header match is exact and case-sensitive; headers
                                                // with no matching unresolved field are ignored.
                                                if (System.Array.IndexOf<string>(keys, field.Name) > -1)
                                                {
                                                    document.SetMetadata(ListValueSplitter.FieldNameEncoder.Encode(field.Name), (Resources.ResourceStrings.HeaderValuePrefix()) + headers[field.Name]);
                                                }
                                            }
                                        }
                                    }
                                    if (!(TryUploadItem(document, out itemType, out itemInfo)))
                                    {
                                        Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogInfo(), Resources.ResourceStrings.UploadRetrySource(), Resources.ResourceStrings.UploadRetryMessage(), document.FullUrl);
                                    }
                                }
                                // The folder permission routine is used when the uploaded item's
                                // type equals FolderObjectType, ignoring case; otherwise the item
                                // routine is used. itemType comes from the last upload, including
                                // the retry.
                                if (string.Compare(FolderObjectType, itemType, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                                {
                                    permissionsSet = TrySetFolderPermissions(document);
                                }
                                else
                                {
                                    permissionsSet = TrySetItemPermissions(document);
                                }
                            }
                            else
                            {
                                // permissionsSet stays true on this path, so a failed upload is
                                // rolled back once and recorded in ItemErrors once.
                                result = false;
                                // CurrentError still holds the upload's error text here, because
                                // the snapshot is restored only in the finally block.
                                ItemErrors = CombinePath(ItemErrors, CurrentError);
                                if (canRollback)
                                {
                                    TryRollbackFolder(document);
                                }
                            }
                            if (!(permissionsSet))
                            {
                                result = false;
                                ItemErrors = CombinePath(ItemErrors, CurrentError);
                                if (canRollback)
                                {
                                    TryRollbackFolder(document);
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            result = false;
                            Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.UploadItemSource(), ex.Message);
                        }
                        finally
                        {
                            // Whatever the upload and permission steps left in CurrentStatus,
                            // CurrentInfo and CurrentError is replaced by the pre-upload snapshot.
                            // Errors survive only through ItemErrors, and HasErrors never goes
                            // from true back to false.
                            CurrentStatus = savedStatus;
                            CurrentInfo = savedInfo;
                            CurrentError = savedError;
                            HasErrors = (HasErrors) || (ItemErrors != string.Empty);
                            document.ResetStatus();
                        }
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Sends one metadata update for the file when the list service supports it, combining
        /// approval, system dates and system users as flags in UpdateType. Services that only
        /// support direct updates go through ApplyDirectMetadata instead. Every return is true;
        /// exceptions from the service reach the caller.
        /// </summary>
        private bool ApplyFileMetadata(RemoteDocument document)
        {
            bool result = true;
            if ((ListService != null && ListService.SupportsMetadataUpdate))
            {
                SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
                // UpdateNone is the starting point; each section below ORs in its own flag, so the
                // final check can tell whether anything needs sending.
                details.UpdateType = SPMetadataUpdateType.UpdateNone;
                if (AppConfig.ContentApprovalEnabled)
                {
                    // Approval is included only when content approval is enabled and the file
                    // setting is not Unspecified. It sends ApprovalStatus, so SetApprovalStatus
                    // has to run first.
                    if (Settings != null && Settings.MetadataSettings.FileContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Unspecified)
                    {
                        details.UpdateType = details.UpdateType | SPMetadataUpdateType.UpdateApprovalStatus;
                        details.ApprovalStatusType = ApprovalStatus;
                        details.Comment = ApprovalComment;
                    }
                }
                if (Settings != null)
                {
                    if (Settings.MetadataSettings.ImportFileCreatedDate || Settings.MetadataSettings.ImportFileModifiedDate)
                    {
                        details.UpdateType = details.UpdateType | SPMetadataUpdateType.UpdateSystemDates;
                        if (Settings.MetadataSettings.ImportFileCreatedDate)
                        {
                            details.SystemDateUpdateType = details.SystemDateUpdateType | SPSystemDateUpdateType.UpdateCreated;
                            // DateTime.MinValue in the UTC field marks it as unset, and then the
                            // local value is sent with kind Local. Example: if FileCreatedUtc
                            // equals MinValue, Created is FileCreated with CreatedKind Local; any
                            // other FileCreatedUtc is sent as-is with kind Utc.
                            if (FileCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                details.CreatedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Local;
                                details.Created = FileCreated;
                            }
                            else
                            {
                                details.CreatedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Utc;
                                details.Created = FileCreatedUtc;
                            }
                        }
                        if (Settings.MetadataSettings.ImportFileModifiedDate)
                        {
                            details.SystemDateUpdateType = details.SystemDateUpdateType | SPSystemDateUpdateType.UpdateLastModified;
                            // Same rule for the modified date: a MinValue FileModifiedUtc falls
                            // back to FileModified with kind Local.
                            if (FileModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                details.ModifiedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Local;
                                details.Modified = FileModified;
                            }
                            else
                            {
                                details.ModifiedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Utc;
                                details.Modified = FileModifiedUtc;
                            }
                        }
                    }
                }
                // Users are added whenever they differ from the NoUser marker, regardless of the
                // user import settings and of whether Settings is null. Each known user sets
                // PersistSystemUsers and its own bit in SystemUserUpdateType.
                if (FileCreatedBy != Resources.ResourceStrings.NoUser())
                {
                    details.UpdateType = details.UpdateType | SPMetadataUpdateType.PersistSystemUsers;
                    details.SystemUserUpdateType = details.SystemUserUpdateType | SPSystemUserUpdateType.UpdateCreatedBy;
                    details.CreatedBy = FileCreatedBy;
                }
                if (FileModifiedBy != Resources.ResourceStrings.NoUser())
                {
                    details.UpdateType = details.UpdateType | SPMetadataUpdateType.PersistSystemUsers;
                    details.SystemUserUpdateType = details.SystemUserUpdateType | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    details.ModifiedBy = FileModifiedBy;
                }

                // No service call is made when nothing set a flag, for example with approval off,
                // no date imports and both users equal to NoUser.
                if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    ListService.UpdateFileMetadata(document.FullUrl, details);
                }
            }
            else if ((ListService != null && ListService.SupportsDirectUpdate))
            {
                ApplyDirectMetadata(document);
            }
            return result;
        }
        /// <summary>
        /// Sends a users-only update with UpdateSystemUsers when either user differs from NoUser
        /// and Settings exists. The user bits come from the import settings: both, created-by only,
        /// or otherwise last-modified-by only, which includes the case where neither setting is on.
        /// Both names are always placed in details. Returns true in every case.
        /// </summary>
        private bool ApplyFileUsers(RemoteDocument document)
        {
            bool result = true;
            if ((ListService != null && ListService.SupportsMetadataUpdate))
            {
                if (FileCreatedBy != Resources.ResourceStrings.NoUser() | FileModifiedBy != Resources.ResourceStrings.NoUser())
                {
                    if (Settings != null)
                    {
                        SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
                        details.UpdateType = SPMetadataUpdateType.UpdateSystemUsers;
                        if ((Settings.MetadataSettings.ImportFileCreatedBy && Settings.MetadataSettings.ImportFileModifiedBy))
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if ((Settings.MetadataSettings.ImportFileCreatedBy))
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }

                        details.CreatedBy = FileCreatedBy;
                        details.ModifiedBy = FileModifiedBy;
                        ListService.UpdateFileMetadata(document.FullUrl, details);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Folder counterpart of ApplyFileMetadata. IsFolder is set, approval uses the folder
        /// approval setting, and dates use the folder fields and folder date settings. Users go
        /// into the same update with UpdateSystemUsers instead of PersistSystemUsers. The update is
        /// addressed by item.DisplayUrl.
        /// </summary>
        private bool ApplyFolderMetadata(SharePointItem item)
        {
            bool result = true;
            if ((ListService != null && ListService.SupportsMetadataUpdate))
            {
                SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
                details.UpdateType = SPMetadataUpdateType.UpdateNone;
                details.IsFolder = true;
                if (AppConfig.ContentApprovalEnabled)
                {
                    if (Settings != null && Settings.MetadataSettings.FolderContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Unspecified)
                    {
                        details.UpdateType = details.UpdateType | SPMetadataUpdateType.UpdateApprovalStatus;
                        details.ApprovalStatusType = ApprovalStatus;
                        details.Comment = ApprovalComment;
                    }
                }
                if (Settings != null)
                {
                    if (Settings.MetadataSettings.ImportFolderCreatedDate || Settings.MetadataSettings.ImportFolderModifiedDate)
                    {
                        details.UpdateType = details.UpdateType | SPMetadataUpdateType.UpdateSystemDates;
                        if (Settings.MetadataSettings.ImportFolderCreatedDate)
                        {
                            details.SystemDateUpdateType = details.SystemDateUpdateType | SPSystemDateUpdateType.UpdateCreated;
                            if (FolderCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                details.CreatedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Local;
                                details.Created = FolderCreated;
                            }
                            else
                            {
                                details.CreatedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Utc;
                                details.Created = FolderCreatedUtc;
                            }
                        }
                        if (Settings.MetadataSettings.ImportFolderModifiedDate)
                        {
                            details.SystemDateUpdateType = details.SystemDateUpdateType | SPSystemDateUpdateType.UpdateLastModified;
                            if (FolderModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                details.ModifiedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Local;
                                details.Modified = FolderModified;
                            }
                            else
                            {
                                details.ModifiedKind = Pelvera.Dockit.Importing.DocKITListManagement12.DateTimeKind.Utc;
                                details.Modified = FolderModifiedUtc;
                            }
                        }
                    }
                }

                // Unlike the file path, folder users depend on Settings: when it is null, no user
                // bits are set even if a user is known. When neither folder user flag is on, the
                // last-modified-by update is still chosen.
                if (FolderCreatedBy != Resources.ResourceStrings.NoUser() | FolderModifiedBy != Resources.ResourceStrings.NoUser())
                {
                    if (Settings != null)
                    {
                        details.UpdateType = details.UpdateType | SPMetadataUpdateType.UpdateSystemUsers;
                        if ((Settings.MetadataSettings.ImportFolderCreatedBy && Settings.MetadataSettings.ImportFolderModifiedBy))
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if ((Settings.MetadataSettings.ImportFolderCreatedBy))
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        details.CreatedBy = FolderCreatedBy;
                        details.ModifiedBy = FolderModifiedBy;
                    }
                }

                if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    ListService.UpdateFolderMetadata(item.DisplayUrl, details);
                }
            }
            else if ((ListService != null && ListService.SupportsDirectUpdate))
            {
                ApplyDirectMetadata(item);
            }
            return result;
        }
        /// <summary>
        /// Sets folder approval through a separate service call using the shared ApprovalStatus and
        /// ApprovalComment. If approval is wanted but the service is missing or lacks metadata
        /// update, it returns false and appends ApprovalNotSupported to CurrentError. With approval
        /// disabled or the folder setting Unspecified, it returns true and does nothing.
        /// </summary>
        private bool ApplyFolderApproval(SharePointItem item)
        {
            bool result = true;
            if (AppConfig.ContentApprovalEnabled)
            {
                if (Settings != null && Settings.MetadataSettings.FolderContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Unspecified)
                {
                    if ((ListService != null && ListService.SupportsMetadataUpdate))
                    {
                        ListService.SetFolderApproval(item.DisplayUrl, ApprovalStatus, ApprovalComment);
                    }
                    else
                    {
                        result = false;
                        string message = "";
                        message += Resources.ResourceStrings.ApprovalNotSupported();
                        CurrentError = CombinePath(CurrentError, message);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Reads one named custom property into propertyValue and returns an empty string on
        /// success or a message otherwise. Unlike ReadDocumentProperties, it opens the file
        /// regardless of ReadOleProperties, using the same file-then-document fallback.
        /// </summary>
        private string ReadCustomProperty(string filePath, string propertyName, ref string propertyValue)
        {
            DSOFile._OleDocumentProperties properties = null;
            DSOFile.CustomProperty property = null;
            System.Text.StringBuilder sb = new StringBuilder();
            string context = Resources.ResourceStrings.ReadCustomPropertyContext();
            try
            {
                if (!(TryOpenOleFile(filePath, context, ref properties)))
                {
                    CloseDocumentProperties(properties, string.Format(Resources.ResourceStrings.CloseContextFormat(), context, filePath));
                    PropertiesOpened = TryOpenOleDocument(filePath, context, ref properties);
                }
                else
                {
                    PropertiesOpened = true;
                }
                // propertyValue is reset once opening is done, so a failed lookup leaves it empty
                // rather than holding the caller's earlier value.
                propertyValue = string.Empty;
                if ((PropertiesOpened && HasReadableCustomProperties(properties)))
                {
                    // A property whose Value is null makes ToString throw. That, like any
                    // exception from the name lookup, lands in the catch below, which records the
                    // file path and exception text.
                    property = properties.CustomProperties[propertyName];
                    propertyValue = property.Value.ToString();
                }
                else
                {
                    // When the properties could not be opened or have no readable custom set, the
                    // message reports the property as not found even though no lookup was made.
                    sb.Append(Resources.ResourceStrings.CustomPropertyPrefix() + propertyName + Resources.ResourceStrings.NotFoundSuffix());
                }
            }
            catch (System.Exception ex)
            {
                sb.Append(Resources.ResourceStrings.MessagePrefix() + filePath + Resources.ResourceStrings.ReadErrorSuffix());
                sb.Append(ex.Message);
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.LogError(), Resources.ResourceStrings.ReadCustomPropertySource(), sb.ToString());
            }
            finally
            {
                property = null;
                // Closing happens in every path, success or exception, using the same context and
                // file path format as the earlier close.
                CloseDocumentProperties(properties, string.Format(Resources.ResourceStrings.CloseContextFormat(), context, filePath));
            }
            if (sb.Length == 0)
            {
                return string.Empty;
            }
            else
                return sb.ToString();
        }
    }
}
