/*
 * Resolves five pieces of folder metadata into StatusCode results: content approval status,
 * approver comments, created date, modified date and created-by user. Each resolver reads its
 * option from DocumentImportingOptions.MetadataSettings and picks a source. Sources include the
 * metadata dictionary keyed by lowercased column name, a property read from a path, a fixed
 * setting, or a header attribute. A non-empty Result string counts as an error. Errors are logged,
 * and then a configured alternate value is tried. The outcome text lands either in
 * StatusCodeMessage when an alternate was applied, or in StatusCodeDescription under a label. The
 * value is assigned after the try block, so an exception caught midway still returns whatever
 * value had been reached.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using Export.Data;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.DocKITListManagement12;
using Pelvera.SharePoint.Remoting.RequestManagement;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Returns the folder's content approval status in StatusCodeValue. BuildApprovalStatusText
        /// runs first, and any text it returns is stored as the description without consulting the
        /// configured source. Otherwise the configured option picks where the status text comes
        /// from, and ParseApprovalStatus turns that text into an SPContentApprovalStatusType. Any
        /// error text is logged before the alternate setting is tried. The approval option read
        /// here also gates ResolveApproverComments.
        /// </summary>
        private StatusCode ResolveContentApprovalStatus(Dictionary<string, object> dictMetadata, FileIdentity fileIdentity, string objFolderPath)
        {
            // When true, Result holds a note about the alternate handling rather than an error, so
            // it goes to StatusCodeMessage instead of the labelled description.
            bool IsErrorFromAlternateColumn = false;
            string Result = "";
            StatusCode PropertiedValue = null;
            FileIdentity _FileIdentity = null;
            Dictionary<string, object> _dictMetadata = null;
            string _objFolderPath = "";
            // Pending is returned whenever no branch assigns another status: the DefaultSPValue
            // option, an empty metadata dictionary, or an exception caught below.
            SPContentApprovalStatusType WorkFlowID = SPContentApprovalStatusType.Pending;
            try
            {
                PropertiedValue = new StatusCode();
                _dictMetadata = dictMetadata;
                _FileIdentity = fileIdentity;
                _objFolderPath = objFolderPath;
                PropertiedValue.StatusCodeTitle = ImportMessages.GetContentApprovalStatusName();
                if (DocumentImportingOptions != null)
                {
                    // IsErrorFromAlternateColumn is still false at this point. A non-empty reply
                    // skips the switch and is stored unlabelled as the description.
                    Result = BuildApprovalStatusText(IsErrorFromAlternateColumn, _FileIdentity);
                    if (String.IsNullOrEmpty(Result))
                    {
                        switch (DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatus)
                        {
                            case ContentApprovalStatusOptions.DefaultSPValue:
                                Result = "";
                                WorkFlowID = SPContentApprovalStatusType.Pending;
                                break;
                            case ContentApprovalStatusOptions.SelectedDropdownValue:
                                // A null or empty dictionary leaves Result empty and the status
                                // Pending, so nothing is logged and no alternate is tried.
                                if (_dictMetadata != null && _dictMetadata.Count > 0)
                                {
                                    // Keys are looked up by the lowercased column name, so the
                                    // dictionary must hold lowercase keys: a column configured as
                                    // "ApprovalStatus" is found only under "approvalstatus".
                                    if (_dictMetadata.ContainsKey(DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()))
                                    {
                                        // The out parameter replaces Result, so a non-empty string
                                        // from ParseApprovalStatus sends this value down the error
                                        // and alternate path below.
                                        WorkFlowID = ParseApprovalStatus(_FileIdentity, _dictMetadata[DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusColumnName.ToLower()].ToString(), true, out Result);
                                    }
                                    else
                                        Result = ImportMessages.GetColumnQuotePrefix() + DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusColumnName + ImportMessages.GetColumnNotFoundInSearchResult();
                                }
                                break;
                            case ContentApprovalStatusOptions.FieldValueFromEmailContent:
                                string FieldValue = "";
                                // ReadCustomProperty returns error text and fills FieldValue
                                // through the ref parameter. The text is parsed only when no error
                                // came back.
                                Result = ReadCustomProperty(_objFolderPath, DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusColumnName, ref FieldValue);
                                if (String.IsNullOrEmpty(Result))
                                {
                                    WorkFlowID = ParseApprovalStatus(_FileIdentity, FieldValue, true, out Result);
                                }
                                break;
                            // The remaining option values are cast straight to the status enum,
                            // which keeps the underlying integer. An option whose value is 2
                            // yields the status whose value is 2, with no error text.
                            default:
                                Result = "";
                                WorkFlowID = (SPContentApprovalStatusType)DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatus;
                                break;
                        }
                        // Error path: the failure is logged first, and then the alternate setting
                        // decides the final status.
                        if (!String.IsNullOrEmpty(Result))
                        {
                            ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetContentApprovalStatusErrorCode(), Result);
                            // The alternate is compared case-insensitively against the
                            // last-uploaded marker text. Any other alternate is treated as a
                            // status name and parsed the same way as a column value.
                            if (String.Compare(DocumentImportingOptions.MetadataSettings.AlternateFolderContentApprovalStatus, ImportMessages.GetLastUploadedValue(), StringComparison.InvariantCultureIgnoreCase) != 0)
                            {
                                WorkFlowID = ParseApprovalStatus(_FileIdentity, DocumentImportingOptions.MetadataSettings.AlternateFolderContentApprovalStatus, true, out Result);
                                // Only a successful alternate parse turns Result into an
                                // informational message. A failed parse leaves its own error text
                                // with the flag false, so it becomes the labelled description.
                                if (String.IsNullOrEmpty(Result))
                                {
                                    IsErrorFromAlternateColumn = true;
                                    Result = ImportMessages.GetAlternateValueAppliedPrefix() + DocumentImportingOptions.MetadataSettings.AlternateFolderContentApprovalStatus + ImportMessages.GetAlternateContentApprovalStatusAppliedSuffix();
                                }
                            }
                            else
                            {
                                // With the last-uploaded marker, the status stays whatever the
                                // failed branch left, and the configuration-failed message is
                                // routed to StatusCodeMessage.
                                IsErrorFromAlternateColumn = true;
                                Result = ImportMessages.GetAlternateValueConfigurationFailedMessage();
                            }
                        }
                        if (!String.IsNullOrEmpty(Result))
                        {
                            if (!IsErrorFromAlternateColumn)
                            {
                                // CombinePath joins the approval-status label with the error text,
                                // so the description names which property failed.
                                Result = CombinePath(ImportMessages.GetContentApprovalStatus(), Result);
                                PropertiedValue.StatusCodeDescription = Result;
                            }
                            else
                                PropertiedValue.StatusCodeMessage = Result;
                        }
                    }
                    else
                        PropertiedValue.StatusCodeDescription = Result;
                }
            }
            catch (Exception ex)
            {
                // The exception is logged with the approval-status exception code, and the status
                // reached before the throw is still returned below.
                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetContentApprovalStatusExceptionCode(), ex.Message);
            }
            PropertiedValue.StatusCodeValue = WorkFlowID;
            return PropertiedValue;
        }

        /// <summary>
        /// Returns approver comment text in StatusCodeValue, or an empty string when no comment is
        /// found. Comments are read only when the folder approval option is not DefaultSPValue,
        /// matching the case in ResolveContentApprovalStatus where no status is applied. The
        /// Comment argument feeds template expansion for the email-content option.
        /// </summary>
        private StatusCode ResolveApproverComments(Dictionary<string, object> dictMetadata, string Comment, string ObjFolderPath)
        {
            string Comments = "";
            StatusCode PropertiedValue = null;
            Dictionary<string, object> _dictMetadata = null;
            try
            {
                PropertiedValue = new StatusCode();
                _dictMetadata = dictMetadata;
                PropertiedValue.StatusCodeTitle = ImportMessages.GetApproverCommentsName();
                // With the default approval value, or no options at all, the switch is skipped and
                // the empty comment is returned.
                if (DocumentImportingOptions != null && DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.DefaultSPValue)
                {
                    switch (DocumentImportingOptions.MetadataSettings.FolderApproverCommentsOption)
                    {
                        case ApproverCommentOptions.SelectedDropdownValue:
                            // A missing dictionary, an empty dictionary or an absent column all
                            // leave Comments empty. Nothing is logged for any of them.
                            if (_dictMetadata != null && _dictMetadata.Count > 0)
                            {
                                // As with the approval column, the configured comment column name
                                // is lowercased before lookup.
                                if (_dictMetadata.ContainsKey(DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusComment.ToLower()))
                                    Comments = _dictMetadata[DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusComment.ToLower()].ToString();
                            }
                            break;
                        case ApproverCommentOptions.FieldValueFromEmailContent:

                            // In this mode the configured comment setting holds a template rather
                            // than a column name, and ExpandTemplateTokens fills it using the
                            // incoming Comment text.
                            Comments = ExpandTemplateTokens(DocumentImportingOptions.MetadataSettings.FolderContentApprovalStatusComment, Comment, false);
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // The failure is logged under the approval-status exception code, since comments
                // belong to the approval step.
                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetContentApprovalStatusExceptionCode(), ex.Message);
            }
            PropertiedValue.StatusCodeValue = Comments;
            return PropertiedValue;
        }

        /// <summary>
        /// Returns the folder created date in StatusCodeValue and a UTC date in
        /// StatusCodeAdditionalValue. DateTime.MinValue in either field means no date was obtained.
        /// Only the header-attribute option fills the UTC value, while every other option fills the
        /// local value. When BuildDateStatusText reports a problem or import is switched off, the
        /// local value stays at its DateTime.Now start.
        /// </summary>
        private StatusCode ResolveFolderCreatedDate(Dictionary<string, object> dictMetadata, string ObjFolderPath)
        {
            // Starts true, and nothing in this method sets it false. As a result, any non-empty
            // Result at the end is stored as StatusCodeMessage.
            bool IsUpdateDateSettings = true;
            string Result = "";
            DateTime FoldCreatedDate = DateTime.Now;
            DateTime FoldCreatedDateUTC = DateTime.MinValue;
            StatusCode PropertiedValue = null;
            Dictionary<string, object> _dictMetadata = null;
            string _ObjFolderPath = "";
            try
            {
                PropertiedValue = new StatusCode();
                _dictMetadata = dictMetadata;
                _ObjFolderPath = ObjFolderPath;
                PropertiedValue.StatusCodeTitle = ImportMessages.GetFolderCreatedDateName();
                if (DocumentImportingOptions != null)
                {
                    // A non-empty reply skips date resolution entirely and is stored as the
                    // labelled description.
                    Result = BuildDateStatusText(false, true);
                    if (String.IsNullOrEmpty(Result))
                    {
                        if (DocumentImportingOptions.MetadataSettings.ImportFolderCreatedDate)
                        {
                            DateTime Datevalue;
                            string Values = "";
                            switch (DocumentImportingOptions.MetadataSettings.FolderCreatedDateOptions)
                            {
                                // No leaves MinValue, which carries no date while raising no
                                // error.
                                case SystemDateUpdateOptions.No:
                                    FoldCreatedDate = DateTime.MinValue;
                                    break;
                                // On success only the UTC field is filled from the header date,
                                // and the local value keeps its DateTime.Now start.
                                case SystemDateUpdateOptions.EmailHeaderAttribute:
                                    Datevalue = DateTime.MinValue;
                                    // When Method equals the unavailable marker, nothing is read
                                    // and the header-unavailable message becomes the error.
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        Result = ReadFileDate(_ObjFolderPath, DocumentImportingOptions.MetadataSettings.FolderCreatedDate, ref Datevalue);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetCreatedDateHeaderUnavailableMessage();
                                    }
                                    if (String.IsNullOrEmpty(Result))
                                    {
                                        FoldCreatedDateUTC = Datevalue.ToUniversalTime();
                                    }
                                    break;
                                // The local value is reset to MinValue first, so an empty
                                // dictionary or a blank cell returns MinValue.
                                case SystemDateUpdateOptions.SelectedDropdownValue:
                                    FoldCreatedDate = DateTime.MinValue;
                                    if (_dictMetadata != null && _dictMetadata.Count > 0)
                                    {
                                        if (_dictMetadata.ContainsKey(DocumentImportingOptions.MetadataSettings.FolderCreatedDate.ToLower()))
                                        {
                                            Values = _dictMetadata[DocumentImportingOptions.MetadataSettings.FolderCreatedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            // A missing column parses the current time text while
                                            // also recording a not-found error. If that parse
                                            // throws, the catch replaces the not-found text with
                                            // the parse error, so Result is non-empty either way.
                                            Values = DateTime.Now.ToString();
                                            Result = ImportMessages.GetColumnQuotePrefix() + DocumentImportingOptions.MetadataSettings.FolderCreatedDate + ImportMessages.GetColumnNotFoundInSearchResult();
                                        }
                                        // The exact-parse format is the date code plus separator
                                        // plus hour code. With a date code of dd/MM/yyyy and an
                                        // hour code of HH:mm, the cell text must contain both
                                        // parts in that order. A value without the time part
                                        // throws and falls into the catch.
                                        string Format = DateFormatCode + ImportMessages.GetDateTimeFormatSeparator() + HourFormatCode;
                                        // Null or whitespace-only text counts as missing, which
                                        // yields the value-missing error instead of a parse
                                        // attempt.
                                        bool bValues = Values == null || String.IsNullOrEmpty(Values.Trim());
                                        if (!bValues)
                                        {
                                            try
                                            {
                                                // Only when the combined format trims to nothing
                                                // does parsing fall back to the current culture.
                                                // Otherwise the invariant culture is used with the
                                                // exact format.
                                                if (Format.Trim() == "")
                                                {
                                                    FoldCreatedDate = DateTime.Parse(Values, CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    FoldCreatedDate = DateTime.ParseExact(Values, Format.Trim(), CultureInfo.InvariantCulture);
                                                }
                                                // A successful parse leaves the switch immediately,
                                                // which has the same effect as the break at the end
                                                // of the case.
                                                break;
                                            }
                                            catch (Exception ex)
                                            {
                                                // The error text carries the exception message, the
                                                // column name and the raw value, so the log shows
                                                // what failed to parse.
                                                Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.FolderCreatedDate + ImportMessages.GetParseWithToFormat() + Values + ImportMessages.GetExceptionLogMessage();
                                                FoldCreatedDate = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            Result = ImportMessages.GetCreatedDateColumnValueMissing();
                                        }
                                    }
                                    break;
                                case SystemDateUpdateOptions.FixedValue:
                                    FoldCreatedDate = DateTime.MinValue;
                                    try
                                    {
                                        // In fixed mode the FolderCreatedDate setting holds date
                                        // text, parsed under the current culture rather than with
                                        // the exact format.
                                        FoldCreatedDate = DateTime.Parse(DocumentImportingOptions.MetadataSettings.FolderCreatedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception Ex)
                                    {
                                        FoldCreatedDate = DateTime.MinValue;
                                        Result = ImportMessages.GetDataFormatExceptionMessage() + Ex.Message + ImportMessages.GetParseWithToFormat() + DocumentImportingOptions.MetadataSettings.FolderCreatedDate + ImportMessages.GetMissedFormatMessage();
                                    }
                                    break;
                                // An empty value that comes back without an error is not treated
                                // as a failure: the date stays MinValue and no alternate is tried.
                                case SystemDateUpdateOptions.FieldValueFromEmailContent:
                                    FoldCreatedDate = DateTime.MinValue;
                                    Values = "";
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        // ReadCustomProperty fills Values through the ref
                                        // parameter and returns error text. Any text it returns
                                        // skips the parse below.
                                        Result = ReadCustomProperty(_ObjFolderPath, DocumentImportingOptions.MetadataSettings.FolderCreatedDate, ref Values);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetCreatedDateFieldUnavailableMessage();
                                    }
                                    bool bValue = Values == null || String.IsNullOrEmpty(Values.Trim());
                                    if (String.IsNullOrEmpty(Result) && !bValue)
                                    {
                                        string Format = DateFormatCode + ImportMessages.GetDateTimeFormatSeparator() + HourFormatCode;

                                        try
                                        {
                                            if (Format.Trim() == "")
                                            {
                                                FoldCreatedDate = DateTime.Parse(Values, CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                FoldCreatedDate = DateTime.ParseExact(Values, Format.Trim(), CultureInfo.InvariantCulture);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            FoldCreatedDate = DateTime.MinValue;
                                            Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.FolderCreatedDate + ImportMessages.GetParseWithToFormat() + Values + ImportMessages.GetExceptionLogMessage();
                                        }
                                    }
                                    break;
                                default:
                                    break;
                            }
                            // Error path: log the failure with the created-date code, then apply
                            // the alternate setting.
                            if (!String.IsNullOrEmpty(Result))
                            {
                                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetCreatedDateErrorCode(), Result);
                                // Any alternate other than the last-uploaded marker is parsed as
                                // date text in the current culture. The local value is cleared
                                // first, so a failed parse returns MinValue.
                                if (String.Compare(DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedDate, ImportMessages.GetLastUploadedValue(), StringComparison.InvariantCultureIgnoreCase) != 0)
                                {
                                    FoldCreatedDate = DateTime.MinValue;
                                    try
                                    {
                                        FoldCreatedDate = DateTime.Parse(DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedDate, CultureInfo.CurrentCulture);
                                        // Clearing Result marks success, and the next block then
                                        // replaces it with the alternate-applied message.
                                        Result = "";
                                    }
                                    catch (Exception ex)
                                    {
                                        FoldCreatedDate = DateTime.MinValue;
                                        Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedDate + ImportMessages.GetExceptionLogMessage();
                                    }
                                    if (String.IsNullOrEmpty(Result))
                                    {
                                        Result = ImportMessages.GetAlternateValueAppliedPrefix() + DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedDate + ImportMessages.GetAlternateCreatedDateAppliedSuffix();
                                        IsUpdateDateSettings = true;
                                    }
                                }
                                else
                                {
                                    // With the last-uploaded marker, no date is assigned. The
                                    // local value stays as the failed branch left it, and the
                                    // message quotes today's short date.
                                    IsUpdateDateSettings = true;
                                    Result = ImportMessages.GetAlternateValueAppliedPrefix() + DateTime.Now.ToShortDateString() + ImportMessages.GetAlternateCreatedDateAppliedSuffix();
                                }
                            }
                            if (!String.IsNullOrEmpty(Result))
                            {
                                if (IsUpdateDateSettings)
                                    PropertiedValue.StatusCodeMessage = Result;
                                else
                                    PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderCreatedDate(), Result);
                            }
                        }
                    }
                    else
                        PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderCreatedDate(), Result);
                }
            }
            catch (Exception ex)
            {
                // Exceptions outside the inner parse handlers are logged, and the dates reached so
                // far are still returned.
                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetCreatedDateExceptionCode(), ex.Message);
            }
            // Local-time result, or MinValue when no date was obtained.
            PropertiedValue.StatusCodeValue = FoldCreatedDate;
            // Filled only by the header-attribute branch. In every other case it stays MinValue.
            PropertiedValue.StatusCodeAdditionalValue = FoldCreatedDateUTC;
            return PropertiedValue;
        }


        /// <summary>
        /// Returns the folder modified date in StatusCodeValue and a UTC date in
        /// StatusCodeAdditionalValue. It follows ResolveFolderCreatedDate option by option, and
        /// adds a DateViaProperty option that reads the content item's modified time. Here the
        /// routing flag starts false. An error whose alternate also fails therefore goes into the
        /// labelled description, while an applied alternate goes into StatusCodeMessage.
        /// </summary>
        private StatusCode ResolveFolderModifiedDate(Dictionary<string, object> dictMetadata, FileIdentity fileIdentity, ContentItem contentItem, string objFolderPath)
        {
            // Set true only when an alternate was applied. This decides between StatusCodeMessage
            // and the labelled description at the end.
            bool IsUpdateDateSettings = false;
            string Result = "";
            DateTime FoldModifiedDate = DateTime.Now;
            DateTime FoldModifiedDateUTC = DateTime.MinValue;
            FileIdentity _FileIdentity = null;
            StatusCode PropertiedValue = null;
            ContentItem _ContentItem = null;
            Dictionary<string, object> _dictMetadata = null;
            string _objFolderPath = "";
            try
            {
                PropertiedValue = new StatusCode();
                _dictMetadata = dictMetadata;
                _objFolderPath = objFolderPath;
                _ContentItem = contentItem;
                _FileIdentity = fileIdentity;
                PropertiedValue.StatusCodeTitle = ImportMessages.GetFolderModifiedDateName();
                if (DocumentImportingOptions != null)
                {
                    Result = BuildDateStatusText(false, false);
                    if (String.IsNullOrEmpty(Result))
                    {
                        if (DocumentImportingOptions.MetadataSettings.ImportFolderModifiedDate)
                        {
                            DateTime Datevalue;
                            string Values = "";
                            switch (DocumentImportingOptions.MetadataSettings.FolderModifiedDateOptions)
                            {
                                case SystemDateUpdateOptions.No:
                                    FoldModifiedDate = DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.EmailHeaderAttribute:
                                    Datevalue = DateTime.MinValue;
                                    // Same availability check as for the created date. An
                                    // unavailable method produces the modified-header message
                                    // instead of a read.
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        Result = ReadFileDate(_objFolderPath, DocumentImportingOptions.MetadataSettings.FolderModifiedDate, ref Datevalue);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetModifiedDateHeaderUnavailableMessage();
                                    }
                                    // Comparing to String.Empty matches the other branches as long
                                    // as the reader returns a non-null string.
                                    if (Result == String.Empty)
                                    {
                                        // As with the created date, only the UTC field is set
                                        // here, and the local value keeps its DateTime.Now start.
                                        FoldModifiedDateUTC = Datevalue.ToUniversalTime();
                                    }
                                    break;
                                case SystemDateUpdateOptions.SelectedDropdownValue:
                                    FoldModifiedDate = DateTime.MinValue;
                                    if (_dictMetadata != null && _dictMetadata.Count > 0)
                                    {
                                        if (_dictMetadata.ContainsKey(DocumentImportingOptions.MetadataSettings.FolderModifiedDate.ToLower()))
                                        {
                                            Values = _dictMetadata[DocumentImportingOptions.MetadataSettings.FolderModifiedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            // A missing column feeds the current time text into
                                            // the parse while recording a not-found error. The
                                            // alternate path below then sets the final value.
                                            Values = DateTime.Now.ToString();
                                            Result = ImportMessages.GetColumnQuotePrefix() + DocumentImportingOptions.MetadataSettings.FolderModifiedDate + ImportMessages.GetColumnNotFoundInSearchResult();
                                        }
                                        // The format is built the same way as for the created
                                        // date: date code, separator, then hour code.
                                        string Format = DateFormatCode + ImportMessages.GetDateTimeFormatSeparator() + HourFormatCode;
                                        // Values always holds a string on this path, either the
                                        // cell's ToString text or the current time text.
                                        bool bValues = String.IsNullOrEmpty(Values.Trim());
                                        if (!bValues)
                                        {
                                            try
                                            {
                                                if (Format.Trim() == "")
                                                {
                                                    FoldModifiedDate = DateTime.Parse(Values, CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    FoldModifiedDate = DateTime.ParseExact(Values, Format.Trim(), CultureInfo.InvariantCulture);
                                                }
                                                break;
                                            }
                                            catch (Exception ex)
                                            {
                                                Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.FolderModifiedDate + ImportMessages.GetParseWithToFormat() + Values + ImportMessages.GetExceptionLogMessage();
                                                FoldModifiedDate = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            Result = ImportMessages.GetModifiedDateColumnValueMissing();
                                        }
                                    }
                                    break;
                                case SystemDateUpdateOptions.FixedValue:
                                    // Unlike the created-date case, the local value is not reset
                                    // before parsing. The catch sets MinValue on failure.
                                    try
                                    {
                                        FoldModifiedDate = DateTime.Parse(DocumentImportingOptions.MetadataSettings.FolderModifiedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception Ex)
                                    {
                                        FoldModifiedDate = DateTime.MinValue;
                                        // The fixed-value error uses the applied-due-to-exception
                                        // wording and quotes the configured setting.
                                        Result = ImportMessages.GetDataFormatExceptionMessage() + Ex.Message + ImportMessages.GetStringAppliedDueToException() + DocumentImportingOptions.MetadataSettings.FolderModifiedDate + ImportMessages.GetExceptionLogMessage();
                                    }
                                    break;
                                case SystemDateUpdateOptions.FieldValueFromEmailContent:
                                    FoldModifiedDate = DateTime.MinValue;
                                    Values = "";
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        Result = ReadCustomProperty(_objFolderPath, DocumentImportingOptions.MetadataSettings.FolderModifiedDate, ref Values);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetModifiedDateFieldUnavailableMessage();
                                    }
                                    // An empty value read without error is not an error: the date
                                    // stays MinValue and no alternate is tried.
                                    bool bValue = String.IsNullOrEmpty(Values.Trim());
                                    if (String.IsNullOrEmpty(Result) && !bValue)
                                    {
                                        string Format = DateFormatCode + ImportMessages.GetDateTimeFormatSeparator() + HourFormatCode;

                                        try
                                        {
                                            if (Format.Trim() == "")
                                            {
                                                FoldModifiedDate = DateTime.Parse(Values, CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                FoldModifiedDate = DateTime.ParseExact(Values, Format.Trim(), CultureInfo.InvariantCulture);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.FolderModifiedDate + ImportMessages.GetParseWithToFormat() + Values + ImportMessages.GetExceptionLogMessage();
                                            FoldModifiedDate = DateTime.MinValue;
                                        }
                                    }
                                    break;
                                // Reads the modified time from the content item rather than from
                                // metadata.
                                case SystemDateUpdateOptions.DateViaProperty:
                                    string _PropertyTag = "";
                                    try
                                    {
                                        _FileIdentity.GetModifiedProperty().ToString();
                                        // The modified time is rendered as text and parsed with
                                        // the invariant culture. Text without a time zone is taken
                                        // as local time, and the result is kept in UTC. When TryParse
                                        // fails, it sets FoldModifiedDate to MinValue.
                                        if (!(DateTime.TryParse(FormatModifiedTime(_ContentItem.GetModifiedTime()), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeLocal, out FoldModifiedDate)))
                                        {
                                            // A failed TryParse is only logged here with its own
                                            // format code. Result stays empty, so no alternate is
                                            // applied and the value returned is MinValue.
                                            ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetModifiedDateFormatErrorCode(), new object[] { ImportMessages.GetColumnValueNotInValidFormat(), _ContentItem.GetModifiedTimeText() });
                                        }
                                        else
                                        {
                                            // Because the parse adjusts to UTC, the value and the
                                            // UTC field both carry the same UTC time.
                                            FoldModifiedDateUTC = FoldModifiedDate;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // An exception thrown while reading the property sets
                                        // Result, which then routes through the alternate handling
                                        // below.
                                        Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + _PropertyTag + ImportMessages.GetExceptionLogMessage();
                                        FoldModifiedDate = DateTime.MinValue;
                                    }
                                    break;
                                default:
                                    break;
                            }
                            // Error path: log with the modified-date code, then try the alternate
                            // setting.
                            if (!String.IsNullOrEmpty(Result))
                            {
                                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetModifiedDateErrorCode(), Result);
                                // Any alternate other than the last-uploaded marker is parsed as
                                // date text in the current culture, after clearing the local
                                // value.
                                if (String.Compare(DocumentImportingOptions.MetadataSettings.AlternateFolderModifiedDate, ImportMessages.GetLastUploadedValue(), StringComparison.InvariantCultureIgnoreCase) != 0)
                                {
                                    FoldModifiedDate = DateTime.MinValue;
                                    try
                                    {
                                        FoldModifiedDate = DateTime.Parse(DocumentImportingOptions.MetadataSettings.AlternateFolderModifiedDate, CultureInfo.CurrentCulture);
                                        Result = "";
                                    }
                                    catch (Exception ex)
                                    {
                                        FoldModifiedDate = DateTime.MinValue;
                                        // A failed alternate parse leaves the flag false, so this
                                        // text becomes the labelled description.
                                        Result = ImportMessages.GetDataFormatExceptionMessage() + ex.Message + ImportMessages.GetAndTryToParseImportColumn() + DocumentImportingOptions.MetadataSettings.AlternateFolderModifiedDate + ImportMessages.GetExceptionLogMessage();
                                    }
                                    if (String.IsNullOrEmpty(Result))
                                    {
                                        Result = ImportMessages.GetAlternateValueAppliedPrefix() + DocumentImportingOptions.MetadataSettings.AlternateFolderModifiedDate + ImportMessages.GetAlternateModifiedDateAppliedSuffix();
                                        IsUpdateDateSettings = true;
                                    }
                                }
                                else
                                {
                                    // With the last-uploaded marker, the flag is set and the
                                    // message quotes today's short date. The local value stays as
                                    // the failed branch left it.
                                    IsUpdateDateSettings = true;
                                    Result = ImportMessages.GetAlternateValueAppliedPrefix() + DateTime.Now.ToShortDateString() + ImportMessages.GetAlternateModifiedDateAppliedSuffix();
                                }
                            }
                            if (!String.IsNullOrEmpty(Result))
                            {
                                if (IsUpdateDateSettings)
                                    PropertiedValue.StatusCodeMessage = Result;
                                else
                                    PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderModifiedDate(), Result);
                            }
                        }
                    }
                    else
                        PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderModifiedDate(), Result);
                }
            }
            catch (Exception ex)
            {
                // Exceptions outside the inner handlers are logged under the modified-date
                // exception code.
                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetModifiedDateExceptionCode(), ex.Message);
            }
            PropertiedValue.StatusCodeValue = FoldModifiedDate;
            // Filled only by the header-attribute and DateViaProperty branches, otherwise
            // MinValue.
            PropertiedValue.StatusCodeAdditionalValue = FoldModifiedDateUTC;
            return PropertiedValue;
        }


        /// <summary>
        /// Renders a modified-time value as text for the invariant-culture TryParse. A DateTime
        /// uses the round-trip "o" pattern, which ends in Z for UTC kind, an offset for local kind
        /// and nothing for unspecified kind, so it parses back without loss. Any other value goes
        /// through Convert.ToString, which turns null into an empty string that TryParse then
        /// rejects.
        /// </summary>
        private static string FormatModifiedTime(object value)
        {
            if (value is DateTime)
                return ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Resolves and validates the folder creator through the user controller. StatusCodeValue
        /// returns the validation status string, not the creator name, and
        /// StatusCodeAdditionalValue returns the last error text from the validation calls. A
        /// not-found or invalid status starts a fallback chain: first the alternate setting, then
        /// ResolveMappedUser with the original creator name.
        /// </summary>
        private StatusCode ResolveFolderCreatedBy(Dictionary<string, object> dictMetadata, FileIdentity fileIdentity, string derivedstring)
        {
            // Set true only when a fallback resolves or is applied. This routes the final text to
            // StatusCodeMessage instead of the labelled description.
            bool IsUpdateDateSettings = false;
            string Result = "";
            string FoldCreator = "";
            // Starting at not-found means any path that never validates, such as the No option or
            // an empty dictionary, still enters the fallback chain.
            string UserStatus = ImportMessages.GetUserNotFoundStatus();
            string _ErrorMSg = "";
            StatusCode PropertiedValue = null;
            FileIdentity _FileIdentity = null;
            Dictionary<string, object> _dictMetadata = null;
            string _derivedstring = "";
            try
            {
                PropertiedValue = new StatusCode();
                PropertiedValue.StatusCodeTitle = ImportMessages.GetFolderCreatedByName();
                _dictMetadata = dictMetadata;
                _FileIdentity = fileIdentity;
                _derivedstring = derivedstring;
                if (DocumentImportingOptions != null)
                {
                    Result = BuildByStatusText(false, true);
                    if (String.IsNullOrEmpty(Result))
                    {
                        if (DocumentImportingOptions.MetadataSettings.ImportFolderCreatedBy)
                        {
                            // Holds the fallback message. When non-empty, it replaces Result
                            // before storing.
                            string AlternateResult = "";
                            switch (DocumentImportingOptions.MetadataSettings.FolderCreatedByOptions)
                            {
                                case SystemUserUpdateOptions.No:
                                    // With No, the creator stays empty and the status stays
                                    // not-found. Result then becomes the not-found text around an
                                    // empty name, which is logged and passed to the fallbacks.
                                    FoldCreator = "";
                                    break;
                                case SystemUserUpdateOptions.FixedValue:
                                    FoldCreator = DocumentImportingOptions.MetadataSettings.FolderCreatedBy;
                                    // A fixed creator setting is validated as an account name or
                                    // email, and the status string becomes the returned value.
                                    UserStatus = _FileIdentity.GetUserController().ValidateUserAccount(FoldCreator, UserIDQueryType.AccountNameOrEmail, ref _ErrorMSg);
                                    break;
                                case SystemUserUpdateOptions.FixedValuewithPeoplePickerValidation:
                                    // The setting is treated as an expression evaluated against
                                    // the metadata and the derived string. Its out error text
                                    // lands in Result, but the account is validated even when that
                                    // text is non-empty.
                                    FoldCreator = ProcessRenameExpression(DocumentImportingOptions.MetadataSettings.FolderCreatedBy, _dictMetadata, _derivedstring, out Result);
                                    UserStatus = _FileIdentity.GetUserController().ValidateUserAccount(FoldCreator, UserIDQueryType.AccountNameOrEmail, ref _ErrorMSg);
                                    break;
                                case SystemUserUpdateOptions.SelectedDropdownValue:
                                    if (_dictMetadata != null && _dictMetadata.Count > 0)
                                    {
                                        if (_dictMetadata.ContainsKey(DocumentImportingOptions.MetadataSettings.FolderCreatedBy.ToLower()))
                                        {
                                            // The creator column is looked up lowercased, like the
                                            // other columns. A missing key records the
                                            // column-not-found text and skips validation.
                                            FoldCreator = _dictMetadata[DocumentImportingOptions.MetadataSettings.FolderCreatedBy.ToLower()].ToString();
                                            UserStatus = _FileIdentity.GetUserController().ValidateUserAccount(FoldCreator, UserIDQueryType.AccountNameOrEmail, ref _ErrorMSg);
                                        }
                                        else
                                            Result = ImportMessages.GetUserColumnQuotePrefix() + DocumentImportingOptions.MetadataSettings.FolderCreatedBy + ImportMessages.GetColumnNotFoundInSearchResult();
                                    }
                                    break;
                                case SystemUserUpdateOptions.FieldValueFromEmailContent:
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        // Creator text is read from the derived string, not from a
                                        // folder path. Validation runs only when the read succeeds
                                        // and returns a name.
                                        Result = ReadCustomProperty(_derivedstring, DocumentImportingOptions.MetadataSettings.FolderCreatedBy, ref FoldCreator);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetCreatedByFieldUnavailableMessage();
                                    }
                                    if (String.IsNullOrEmpty(Result) && !String.IsNullOrEmpty(FoldCreator))
                                    {
                                        UserStatus = _FileIdentity.GetUserController().ValidateUserAccount(FoldCreator, UserIDQueryType.AccountNameOrEmail, ref _ErrorMSg);
                                    }
                                    break;
                                case SystemUserUpdateOptions.FieldValueFromEmailContentDirectoryService:
                                    if (Method != ImportMessages.GetUnavailableMethod())
                                    {
                                        // Same as the previous case, but the value comes from
                                        // ReadDocumentProperty.
                                        Result = ReadDocumentProperty(_derivedstring, DocumentImportingOptions.MetadataSettings.FolderCreatedBy, ref FoldCreator);
                                    }
                                    else
                                    {
                                        Result = ImportMessages.GetCreatedByFieldUnavailableMessage();
                                    }
                                    if (String.IsNullOrEmpty(Result) && !String.IsNullOrEmpty(FoldCreator))
                                    {
                                        UserStatus = _FileIdentity.GetUserController().ValidateUserAccount(FoldCreator, UserIDQueryType.AccountNameOrEmail, ref _ErrorMSg);
                                    }
                                    break;
                            }
                            // A status turns into error text only when no earlier error exists.
                            // Otherwise the earlier error is what gets logged.
                            if (String.IsNullOrEmpty(Result))
                            {
                                if (UserStatus == ImportMessages.GetUserNotFoundStatus())
                                {
                                    Result = ImportMessages.GetUserNotFoundPrefix() + FoldCreator + ImportMessages.GetUserNotFoundInSharePointSuffix();
                                }
                                else if (UserStatus == ImportMessages.GetUserInvalidStatus())
                                {
                                    Result = ImportMessages.GetUserInvalidPrefix() + FoldCreator + ImportMessages.GetUserNotFoundInSharePointSuffix();
                                }
                                if (!String.IsNullOrEmpty(Result))
                                {
                                    ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetCreatedByErrorCode(), Result);
                                }
                            }
                            else
                            {
                                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetCreatedByErrorCode(), Result);
                            }
                            // First fallback. With the last-uploaded type, the message quotes Path
                            // but the status stays not-found, so the mapped-user step below still
                            // runs.
                            if (UserStatus == ImportMessages.GetUserNotFoundStatus() || UserStatus == ImportMessages.GetUserInvalidStatus())
                            {
                                if (DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedByType == AlternatevlaueType.LastUploadedValue)
                                {
                                    Result = ImportMessages.GetAlternateValueAppliedPrefix() + Path + ImportMessages.GetAlternateCreatedByAppliedSuffix();
                                    IsUpdateDateSettings = true;
                                }
                                else
                                {
                                    // The alternate account is validated through ResolveUserId.
                                    // Its applied message is set even when that check fails,
                                    // unless the mapped-user step replaces it.
                                    UserStatus = ResolveUserId(_FileIdentity, DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedBy, ref _ErrorMSg);
                                    AlternateResult = ImportMessages.GetAlternateValueAppliedPrefix() + DocumentImportingOptions.MetadataSettings.AlternateFolderCreatedBy + ImportMessages.GetAlternateCreatedByAppliedSuffix();
                                    if (UserStatus != ImportMessages.GetUserNotFoundStatus() && UserStatus != ImportMessages.GetUserInvalidStatus())
                                    {
                                        IsUpdateDateSettings = true;
                                    }
                                }
                            }
                            // Second fallback. ResolveMappedUser receives the original creator
                            // name, and its message replaces any alternate message.
                            if (UserStatus == ImportMessages.GetUserNotFoundStatus() || UserStatus == ImportMessages.GetUserInvalidStatus())
                            {
                                string _Result = "";
                                UserStatus = ResolveMappedUser(_FileIdentity, out _Result, FoldCreator, ImportMessages.GetFolderCreatedByName(), ref _ErrorMSg);
                                AlternateResult = _Result;
                                if (UserStatus != ImportMessages.GetUserNotFoundStatus() && UserStatus != ImportMessages.GetUserInvalidStatus())
                                {
                                    IsUpdateDateSettings = true;
                                }
                            }
                            // A fallback message takes priority over the error text gathered
                            // earlier.
                            if (!String.IsNullOrEmpty(AlternateResult))
                            {
                                Result = AlternateResult;
                            }
                            if (!String.IsNullOrEmpty(Result))
                            {
                                if (IsUpdateDateSettings)
                                    PropertiedValue.StatusCodeMessage = Result;
                                else
                                    PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderCreator(), Result);
                            }
                        }
                    }
                    else
                        PropertiedValue.StatusCodeDescription = CombinePath(ImportMessages.GetFolderCreator(), Result);
                }
            }
            catch (Exception ex)
            {
                // The exception is logged, and the status and error text reached so far are still
                // returned.
                ActiveErrorLogWriter.WriteToLog(ImportMessages.GetLogTitle(), ImportMessages.GetCreatedByExceptionCode(), ex.Message);
            }
            // Returns the status after all fallbacks. When everything fails, this is the not-found
            // or invalid status.
            PropertiedValue.StatusCodeValue = UserStatus;
            // Holds whatever the last validation call wrote, which may come from a fallback rather
            // than from the first check.
            PropertiedValue.StatusCodeAdditionalValue = _ErrorMSg;
            return PropertiedValue;
        }
    }
}
