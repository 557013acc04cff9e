/*
 * Resolves taxonomy term paths against a term cache, creating any missing trailing levels, and
 * builds per-file import metadata entries for content type, approval status, approver comment and
 * created date. The two term methods split a path on the ImportMessages.ciy() separator and reject
 * labels with reserved characters. They then walk the cache one level at a time to the deepest
 * existing term and hand the missing tail to a creation call; any error message gathered along the
 * way is raised as an ApplicationException at the end. Each Build...Value method returns a new
 * ImportFileMetadata whose FieldValue holds the chosen value and whose Warning or error field
 * records problems, driven by the shared ef settings. The content type, approval status and
 * created date builders retry with a configured alternate value when the primary option fails, and
 * record that success as a Warning.
 */
namespace App.Importing
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using Export.Data;
    using Pelvera.DocKIT.Controls;
    using Pelvera.Windows.Application.Logging;
    using ImportFileMetadata = RemoteSiteModel.NamedField;
    using SPContentApprovalStatusType = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType;
    using TermDetails = Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails;

    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Returns the TermDetails that the term store creates for the missing tail of termPath,
        /// below the deepest level that already exists. ret is assigned only in that creation step,
        /// so a path whose levels all exist, or an empty path, gives null. Reserved characters in a
        /// label raise InvalidTermPathException; every other failure ends in an
        /// ApplicationException carrying the collected message.
        /// </summary>
        internal TermDetails FindTermByPath(CacheKey termCache, string termPath)
        {
            TermDetails ret = null;
            // errorMessage collects the failure text from the lookup loop, the creation call's out
            // parameter or its exception, and decides the throw at the end of the method.
            string errorMessage = string.Empty;
            // When the cache is null or AllowsFillIn reports false, no lookup happens and the method
            // returns null without an error.
            if (termCache != null && termCache.AllowsFillIn())
            {
                // RemoveEmptyEntries drops empty segments, so leading, trailing or doubled
                // separators do not add levels. termPath must not be null here, because this Split
                // runs outside any try block.
                var pathTerms = termPath.Split(new[] { ImportMessages.ciy() }, StringSplitOptions.RemoveEmptyEntries);
                var nonExistingLevelTerm = string.Empty;
                var currentTermPath = string.Empty;
                // Starts at the root id so that, if the first level is already missing, the new
                // terms are created directly under the root.
                var currentTermId = termCache.GetRootTermId();
                var hasValidTermName = true;
                var isInvalidTermLabel = false;
                // The list's language id is passed to every level lookup in the loop below.
                var lcid = termCache.GetList().__nc42249396cb3145d78cca72c();

                try
                {
                    for (var i = 0; i < pathTerms.Length; i++)
                    {
                        var pathTerm = pathTerms[i];
                        // A label containing a double quote, semicolon, angle bracket or pipe
                        // marks the whole path invalid, and the scan stops at the first such
                        // label.
                        if (pathTerm.IndexOfAny(new[] { '\"', ';', '<', '>', '|' }) != -1)
                        {
                            isInvalidTermLabel = true;
                            hasValidTermName = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    hasValidTermName = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cje(), new object[] { ImportMessages.cjb(), ex.Message });
                }
                // This exception is thrown before any lookup or creation and is not wrapped in
                // ApplicationException, so callers can tell a malformed path apart from a lookup
                // failure.
                if (isInvalidTermLabel)
                {
                    throw new InvalidTermPathException(termPath);
                }
                // Example: for levels A, B, C where only A and A+B exist, i=0 and i=1 find terms
                // and move currentTermId to B's id; i=2 finds nothing, so the missing tail is "C"
                // and B becomes the parent.
                for (var i = 0; i < pathTerms.LongLength; i++)
                {
                    try
                    {
                        // A lookup exception in an earlier pass clears hasValidTermName, so the
                        // following pass stops the walk here.
                        if (!hasValidTermName)
                        {
                            break;
                        }
                        // The prefix always covers levels 0 through i. So when the loop ends,
                        // currentTermId is the deepest existing level, or the root id from GetRootTermId
                        // when not even the first level exists.
                        currentTermPath = termCache.GetRootTermId() + ImportMessages.ciy() + string.Join(ImportMessages.ciy(), pathTerms, 0, i + 1);
                        var term = FindTermDetails(termCache, currentTermPath, lcid);
                        if (term == null)
                        {
                            // The tail is joined from the first missing level through the last, so
                            // several missing levels are passed in one string for creation in a
                            // single call.
                            nonExistingLevelTerm = string.Join(ImportMessages.ciy(), pathTerms, i, pathTerms.Length - i);
                            break;
                        }
                        // Only a found term moves the parent id forward; currentTermId always
                        // names the last level that exists.
                        currentTermId = term.TermGUID;
                    }
                    catch (Exception ex)
                    {
                        // The lookup failure is kept in errorMessage and causes an
                        // ApplicationException at the end, even though the creation step is
                        // skipped.
                        hasValidTermName = false;
                        errorMessage = ImportMessages.cjc();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cje(), new object[] { ImportMessages.cjd(), ex.Message });
                    }
                }

                try
                {
                    // Creation runs only when every lookup succeeded and at least one level was
                    // missing.
                    if (hasValidTermName && !string.IsNullOrEmpty(nonExistingLevelTerm))
                    {
                        // new Guid(currentTermId) throws FormatException if the id is not in GUID
                        // form; the catch below turns that into the error message. A non-empty out
                        // message from the call also leads to the throw below.
                        ret = TermStore.rjzlR(termCache.GetOwnerList().GetObjectId(),
                                            termCache.GetInternalName(), new Guid(currentTermId),
                                            nonExistingLevelTerm, out errorMessage);
                    }
                }
                catch (Exception ex)
                {
                    // This replaces any earlier message, so the creation exception text is the one
                    // that is thrown.
                    errorMessage = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cje(), ex.Message);
                }
            }

            // Whitespace-only messages count as no error.
            if (!string.IsNullOrWhiteSpace(errorMessage))
            {
                throw new ApplicationException(errorMessage);
            }
            return ret;
        }

        /// <summary>
        /// Works like FindTermByPath but resolves through the cache itself: levels are found with
        /// GetTermAtPath and missing ones are made with CreateMissingTerms, which returns a
        /// TermReference rather than TermDetails. Being static, it uses no instance state and can
        /// be called without an exporter.
        /// </summary>
        internal static CacheKey.TermInfo.TermReference FindTermReference(CacheKey termCache, string termPath)
        {
            CacheKey.TermInfo.TermReference ret = null;
            string errorMessage = string.Empty;
            if (termCache != null && termCache.AllowsFillIn())
            {
                // Null termPath throws here when the cache allows fill-in; an empty path gives no
                // levels and so a null result.
                var pathTerms = termPath.Split(new[] { ImportMessages.ciy() }, StringSplitOptions.RemoveEmptyEntries);
                var nonExistingLevelTerm = string.Empty;
                var currentTermPath = string.Empty;
                // With no level found, the parent passed for creation is the all-zero GUID text
                // and the set id stays empty.
                var currentTermId = Guid.Empty.ToString();
                var currentSetId = string.Empty;
                var hasValidTermName = true;
                var isInvalidTermLabel = false;

                try
                {
                    for (var i = 0; i < pathTerms.Length; i++)
                    {
                        var pathTerm = pathTerms[i];
                        // Same reserved-character rule as FindTermByPath, so both methods reject
                        // the same labels.
                        if (pathTerm.IndexOfAny(new[] { '\"', ';', '<', '>', '|' }) != -1)
                        {
                            isInvalidTermLabel = true;
                            hasValidTermName = false;
                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    hasValidTermName = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cja(), new object[] { ImportMessages.cjb(), ex.Message });
                }
                if (isInvalidTermLabel)
                {
                    throw new InvalidTermPathException(termPath);
                }
                // Example: for levels A, B where A exists, the first pass records A's RecordId and
                // RecordLabel; the second finds nothing and sets the missing tail to "B".
                for (var i = 0; i < pathTerms.LongLength; i++)
                {
                    try
                    {
                        if (!hasValidTermName)
                        {
                            break;
                        }
                        // Unlike FindTermByPath, the lookup path starts with the separator itself
                        // instead of the root id.
                        currentTermPath = ImportMessages.ciy() + string.Join(ImportMessages.ciy(), pathTerms, 0, i + 1);
                        var term = termCache.GetTermAtPath(currentTermPath);
                        if (term == null)
                        {
                            nonExistingLevelTerm = string.Join(ImportMessages.ciy(), pathTerms, i,
                                                               pathTerms.Length - i);
                            break;
                        }
                        // RecordId and RecordLabel are kept in step, so both describe the same
                        // deepest existing term when CreateMissingTerms is called.
                        currentTermId = term.RecordId;
                        currentSetId = term.RecordLabel;
                    }
                    catch (Exception ex)
                    {
                        hasValidTermName = false;
                        errorMessage = ImportMessages.cjc();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cja(), new object[] { ImportMessages.cjd(), ex.Message });
                    }
                }

                try
                {
                    // As in FindTermByPath, nothing is created after a lookup failure or when
                    // every level exists.
                    if (hasValidTermName && !string.IsNullOrEmpty(nonExistingLevelTerm))
                    {
                        ret = termCache.CreateMissingTerms(currentTermId, currentSetId, nonExistingLevelTerm);
                    }
                }
                catch (Exception ex)
                {
                    errorMessage = ex.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ciz(), ImportMessages.cja(), ex.Message);
                }
            }
            // Collected errors from the loop or creation are rethrown as ApplicationException; the
            // invalid-label case has already thrown above.
            if (!string.IsNullOrWhiteSpace(errorMessage))
            {
                throw new ApplicationException(errorMessage);
            }
            return ret;
        }
        /// <summary>
        /// Chooses the content type id for one file from the configured FileContentTypeOption,
        /// falls back to the alternate content type when the option fails, and as a last resort
        /// takes the identity's first content type. A null FieldValue means no content type could
        /// be found.
        /// </summary>
        private ImportFileMetadata BuildContentTypeValue(Dictionary<string, object> properties, FileIdentity fileIdentity,
                                                         ContentFile contentFile, CacheKey sourceTermCache, CacheKey targetTermCache, string filePath)
        {
            var errorMessage = string.Empty;
            var isErrorMessage = false;
            ImportFileMetadata contentTypeMetadata = null;
            FileIdentity itemIdentity = null;
            ContentFile itemContentFile = null;
            ContentTypeId contentTypeId = null;
            CacheKey sourceCache = null;
            CacheKey targetCache = null;
            Dictionary<string, object> itemProperties = null;
            string itemFilePath = string.Empty;
            try
            {
                contentTypeMetadata = new ImportFileMetadata();
                itemProperties = properties;
                sourceCache = sourceTermCache;
                targetCache = targetTermCache;
                itemContentFile = contentFile;
                itemIdentity = fileIdentity;
                itemFilePath = filePath;
                // Sets the entry's name from ImportMessages.civ(); each builder below uses its own
                // string the same way.
                contentTypeMetadata.__ne4a280d20f0fb19bff4121a7 = ImportMessages.civ();
                // With no settings object, no option is applied and only the first-content-type
                // fallback further down can set a value.
                if (ef != null)
                {
                    switch (ef.MetadataSettings.FileContentTypeOption)
                    {
                        case ContentTypeOptions.UseExistingContentTypes:
                            // If the identity lists no content types, the id stays null and no
                            // error is recorded for this option.
                            if (itemIdentity.GetContentTypes() != null && itemIdentity.GetContentTypes().Count > 0)
                            {
                                contentTypeId = itemIdentity.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;
                        case ContentTypeOptions.UseSpecifiedSameContentTypeForAllFiles:
                            // ResolveFieldByName returns an error text and sets contentTypeId
                            // through ref when it resolves the name.
                            errorMessage = ResolveFieldByName(itemContentFile, ef.MetadataSettings.FileContentType, sourceCache, targetCache, ref contentTypeId);
                            break;
                        case ContentTypeOptions.UseSpecifiedContentTypeForAllFiles:
                            // The rename expression is expanded with this file's properties first.
                            // Its out message is then replaced by ResolveFieldByName's return, so
                            // only the resolution result decides whether the alternate is tried.
                            errorMessage = ResolveFieldByName(itemContentFile, ProcessRenameExpression(ef.MetadataSettings.FileContentType, itemProperties, itemFilePath, out errorMessage).ToString(), sourceCache, targetCache, ref contentTypeId);
                            break;
                        case ContentTypeOptions.UseSpecifiedContentTypeFromFile:
                            // When the file has no properties, no error is set, and the id is left
                            // for the fallback to the first content type.
                            if (itemProperties != null && itemProperties.Count > 0)
                            {
                                // Property keys are looked up by the lowercased setting name, so
                                // the dictionary must store its keys in lowercase.
                                if (itemProperties.ContainsKey(ef.MetadataSettings.FileContentType.ToLower()))
                                {
                                    errorMessage = ResolveFieldByName(itemContentFile, itemProperties[ef.MetadataSettings.FileContentType.ToLower()].ToString(), sourceCache, targetCache, ref contentTypeId);
                                }
                                else
                                {
                                    errorMessage = ImportMessages.bjy() + ef.MetadataSettings.FileContentType + ImportMessages.cgx();
                                }
                            }
                            break;
                        case ContentTypeOptions.UseSpecifiedContentTypeFromFileOrSiteDefault:
                            var fileContentType = string.Empty;
                            // When Method equals the ImportMessages.һ() value, the file's property
                            // is not read; cio becomes the error and the site-default branch below
                            // is taken.
                            if (Method != ImportMessages.һ())
                            {
                                errorMessage = ReadCustomProperty(itemFilePath, ef.MetadataSettings.FileContentType, ref fileContentType);
                            }
                            else
                            {
                                errorMessage = ImportMessages.cio();
                            }
                            // On a failed read, errorMessage stays set after the default is
                            // picked, so the alternate handling below still runs and can replace
                            // that default.
                            if (string.IsNullOrEmpty(errorMessage))
                            {
                                errorMessage = ResolveFieldByName(itemContentFile, fileContentType, sourceCache, targetCache, ref contentTypeId);
                            }
                            else
                            {
                                if (itemIdentity.GetContentTypes() != null && itemIdentity.GetContentTypes().Count > 0)
                                {
                                    contentTypeId = itemIdentity.GetContentTypes().GetByInternalNameOrTitle(0);
                                }
                                else
                                {
                                    contentTypeId = null;
                                }
                            }
                            break;
                    }
                    // Any failure is logged, then replaced by either the alternate's result or a
                    // note that takes the place of the error.
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.ciw(), errorMessage);
                        // Comparing the alternate with ImportMessages.cgp() ignoring case decides
                        // whether an alternate is configured; when it matches, none is tried and
                        // the cir note is stored as a warning.
                        if (!string.Equals(ef.MetadataSettings.AlternateFileContentType, ImportMessages.cgp(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // The alternate is resolved by name like the specified type, and on
                            // success it overwrites contentTypeId through the ref argument.
                            errorMessage = ResolveFieldByName(itemContentFile, ef.MetadataSettings.AlternateFileContentType, sourceCache, targetCache, ref contentTypeId);
                            if (string.IsNullOrEmpty(errorMessage))
                            {
                                // When the alternate resolves, isErrorMessage marks the text as a
                                // note about the substitute value. It is stored in Warning, not in
                                // the error field.
                                isErrorMessage = true;
                                errorMessage = ImportMessages.che() + ef.MetadataSettings.AlternateFileContentType + ImportMessages.ciq();
                            }
                            else
                            {
                                // The alternate's own failure text stays in errorMessage with
                                // isErrorMessage false, so it ends up in the error field below.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.ciw(), new object[] { ImportMessages.cix(), errorMessage });
                            }
                        }
                        else
                        {
                            isErrorMessage = true;
                            errorMessage = ImportMessages.cir();
                        }
                    }
                    // Real failures go to the error field, prefixed with ImportMessages.cis() via
                    // CombinePath; notes about substitutes go to Warning.
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        if (!isErrorMessage)
                        {
                            contentTypeMetadata.__nfe800b3a19080f2dcaeb7856 = CombinePath(ImportMessages.cis(), errorMessage);
                        }
                        else
                        {
                            contentTypeMetadata.Warning = errorMessage;
                        }
                    }
                }
                // This last fallback also runs when ef is null or every option failed, so a file
                // whose identity lists any content type always gets the first one.
                if (contentTypeId == null && itemIdentity.GetContentTypes() != null && itemIdentity.GetContentTypes().Count > 0)
                {
                    contentTypeId = itemIdentity.GetContentTypes().GetByInternalNameOrTitle(0);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.ciw(), ex.Message);
            }
            // An exception before the entry was created leaves contentTypeMetadata null, and this
            // assignment then throws NullReferenceException.
            contentTypeMetadata.FieldValue = contentTypeId;
            return contentTypeMetadata;
        }
        /// <summary>
        /// Chooses the approval status for one file from FileContentApprovalStatus and returns it
        /// in FieldValue. Pending is the result whenever no option yields another status.
        /// </summary>
        private ImportFileMetadata BuildApprovalStatusValue(Dictionary<string, object> properties, FileIdentity fileIdentity,
                                                            string filePath)
        {
            var isErrorMessage = false;
            var errorMessage = string.Empty;
            ImportFileMetadata contentApprovalStatusMetadata = null;
            Dictionary<string, object> itemProperties = null;
            FileIdentity itemIdentity = null;
            string itemFilePath = string.Empty;
            // Pending is kept when the pre-check fails or when a column or file property cannot be
            // read.
            var approvalStatusType = SPContentApprovalStatusType.Pending;
            try
            {
                contentApprovalStatusMetadata = new ImportFileMetadata();
                itemProperties = properties;
                itemIdentity = fileIdentity;
                itemFilePath = filePath;
                contentApprovalStatusMetadata.__ne4a280d20f0fb19bff4121a7 = ImportMessages.cij();
                if (ef != null)
                {
                    // A non-empty text from BuildApprovalStatusText skips every option, and that
                    // text is stored unprefixed in the error field.
                    errorMessage = BuildApprovalStatusText(true, itemIdentity);
                    if (string.IsNullOrEmpty(errorMessage))
                    {
                        switch (ef.MetadataSettings.FileContentApprovalStatus)
                        {
                            case ContentApprovalStatusOptions.None:
                                errorMessage = string.Empty;
                                approvalStatusType = SPContentApprovalStatusType.Pending;
                                break;
                            case ContentApprovalStatusOptions.UseColumn:
                                if (itemProperties != null && itemProperties.Count > 0)
                                {
                                    if (itemProperties.ContainsKey(ef.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()))
                                    {
                                        // The false flag goes to ParseApprovalStatus for column
                                        // values, while the file-property case passes true; the
                                        // parser sets errorMessage through out.
                                        approvalStatusType = ParseApprovalStatus(itemIdentity, itemProperties[ef.MetadataSettings.FileContentApprovalStatusColumnName.ToLower()].ToString(), false, out errorMessage);
                                    }
                                    else
                                    {
                                        errorMessage = ImportMessages.bjy() + ef.MetadataSettings.FileContentApprovalStatusColumnName + ImportMessages.cgx();
                                    }
                                }
                                break;
                            case ContentApprovalStatusOptions.UseDefaultFileStatus:
                                var columnValue = string.Empty;
                                // Unlike the content type and created date builders, this reads
                                // the file property without checking Method first.
                                errorMessage = ReadCustomProperty(itemFilePath,
                                                     ef.MetadataSettings.FileContentApprovalStatusColumnName,
                                                     ref columnValue);
                                if (string.IsNullOrEmpty(errorMessage))
                                {
                                    approvalStatusType = ParseApprovalStatus(itemIdentity, columnValue, true,
                                                     out errorMessage);
                                }
                                break;
                            // Any remaining option is cast directly to
                            // SPContentApprovalStatusType, which relies on those option values
                            // matching the enum's numeric values.
                            default:
                                errorMessage = string.Empty;
                                approvalStatusType = (SPContentApprovalStatusType)ef.MetadataSettings.FileContentApprovalStatus;
                                break;
                        }

                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cii(), errorMessage);
                            // The same ImportMessages.cgp() comparison as the other builders
                            // decides whether an alternate status is configured.
                            if (!string.Equals(ef.MetadataSettings.AlternateFileContentApprovalStatus,
                                               ImportMessages.cgp(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // The alternate is parsed with the column flag false. If it fails
                                // too, its parse error stays in errorMessage and goes to the error
                                // field.
                                approvalStatusType = ParseApprovalStatus(itemIdentity,
                                                 ef.MetadataSettings.AlternateFileContentApprovalStatus, false,
                                                 out errorMessage);
                                if (string.IsNullOrEmpty(errorMessage))
                                {
                                    isErrorMessage = true;
                                    errorMessage = ImportMessages.che() + ef.MetadataSettings.AlternateFileContentApprovalStatus + ImportMessages.cil();
                                }
                            }
                            else
                            {
                                // With no alternate configured, the note text depends on the
                                // identity check: ciu when it is true, cim otherwise. Either one
                                // is stored as a warning.
                                isErrorMessage = true;
                                if (itemIdentity.__n1c5b1d8e326d96069b1abf1a())
                                {
                                    errorMessage = ImportMessages.ciu();
                                }
                                else
                                {
                                    errorMessage = ImportMessages.cim();
                                }
                            }
                        }
                        // Parse and read failures are prefixed with ImportMessages.cin() and
                        // stored as errors, while substitution notes go to Warning.
                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            if (!isErrorMessage)
                            {
                                errorMessage = CombinePath(ImportMessages.cin(), errorMessage);
                                contentApprovalStatusMetadata.__nfe800b3a19080f2dcaeb7856 = errorMessage;
                            }
                            else
                            {
                                contentApprovalStatusMetadata.Warning = errorMessage;
                            }
                        }
                    }
                    else
                    {
                        contentApprovalStatusMetadata.__nfe800b3a19080f2dcaeb7856 = errorMessage;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cii(), ex.Message);
            }
            // On an exception the status set so far, Pending by default, is still returned.
            contentApprovalStatusMetadata.FieldValue = approvalStatusType;
            return contentApprovalStatusMetadata;
        }
        /// <summary>
        /// Reads the approver comment for one file, from a column or from static text with its
        /// tokens expanded. An empty string is returned when approval status is off, the option
        /// matches neither case or the column is missing.
        /// </summary>
        private ImportFileMetadata BuildApproverCommentValue(Dictionary<string, object> properties,
                                                             string fileName, string filePath)
        {
            var errorMessage = string.Empty;
            ImportFileMetadata approverCommentMetadata = null;
            Dictionary<string, object> itemProperties = null;
            var approverComment = string.Empty;
            try
            {
                approverCommentMetadata = new ImportFileMetadata();
                itemProperties = properties;

                approverCommentMetadata.__ne4a280d20f0fb19bff4121a7 = ImportMessages.cih();
                // Comments are only produced when some approval status option is active, because a
                // comment without a status has nothing to apply to.
                if (ef != null && ef.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.None)
                {
                    switch (ef.MetadataSettings.FileApproverCommentsOption)
                    {
                        case ApproverCommentOptions.UseColumn:
                            if (itemProperties != null && itemProperties.Count > 0)
                            {
                                // Lowercased key lookup, as in the other builders, so property
                                // keys must be lowercase.
                                if (itemProperties.ContainsKey(ef.MetadataSettings.FileContentApprovalStatusComment.ToLower()))
                                {
                                    approverComment = itemProperties[ef.MetadataSettings.FileContentApprovalStatusComment.ToLower()].ToString();
                                }
                                else
                                {
                                    // A missing column is only logged; no Warning or error is set
                                    // on the returned entry and no alternate exists for comments.
                                    errorMessage = ImportMessages.bjy() + ef.MetadataSettings.FileContentApprovalStatusComment + ImportMessages.cgx();
                                }
                            }
                            break;
                        // The same setting holds the column name for UseColumn and the text
                        // template here; fileName feeds the token expansion.
                        case ApproverCommentOptions.UseStaticText:
                            approverComment = ExpandTemplateTokens(ef.MetadataSettings.FileContentApprovalStatusComment, fileName, false);
                            break;
                    }
                    if (!string.IsNullOrEmpty(errorMessage))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cii(), errorMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cii(), ex.Message);
            }

            // The comment is returned even when empty, so callers always get an entry with a
            // string value.
            approverCommentMetadata.FieldValue = approverComment;
            return approverCommentMetadata;
        }
        /// <summary>
        /// This works out the created date for one file. FieldValue carries the date to set, and
        /// MinValue there means none was chosen. DestinationDateLocal carries an existing
        /// file date in UTC, and only the existing-date option sets it.
        /// </summary>
        private ImportFileMetadata BuildCreatedDateValue(Dictionary<string, object> properties, string filePath)
        {
            var isErrorMessage = false;
            var errorMessage = string.Empty;
            // Starts at the current local time; when ImportFileCreatedDate is off, or the
            // existing-date option runs, this value is returned unchanged.
            var createdDate = DateTime.Now;
            // MinValue here means no existing file date was read, and only the existing-date
            // option replaces it.
            var systemCreatedDate = DateTime.MinValue;
            ImportFileMetadata fileCreatedMetadata = null;
            Dictionary<string, object> itemProperties = null;
            var fileMetadataStatus = string.Empty;
            try
            {
                fileCreatedMetadata = new ImportFileMetadata();
                itemProperties = properties;

                fileCreatedMetadata.__ne4a280d20f0fb19bff4121a7 = ImportMessages.cas();
                if (ef != null)
                {
                    // A non-empty status text skips date handling, and the text plus
                    // ImportMessages.bnz() is stored as an error prefixed with
                    // ImportMessages.cif().
                    fileMetadataStatus = BuildDateStatusText(true, true);
                    if (string.IsNullOrEmpty(fileMetadataStatus))
                    {
                        if (ef.MetadataSettings.ImportFileCreatedDate)
                        {
                            DateTime existingCreatedDate = DateTime.MinValue;
                            string fileCreatedDate = string.Empty;
                            switch (ef.MetadataSettings.FileCreatedDateOptions)
                            {
                                // MinValue in FieldValue means no explicit date is chosen for this
                                // file.
                                case SystemDateUpdateOptions.UseCurrentSystemDate:
                                    createdDate = DateTime.MinValue;
                                    break;
                                // This option leaves createdDate at the current time and reports
                                // the file's own date through systemCreatedDate.
                                case SystemDateUpdateOptions.UseExistingFileCreatedDate:
                                    existingCreatedDate = DateTime.MinValue;
                                    // As in the content type builder, when Method equals the
                                    // ImportMessages.һ() value the file date is not read and cia
                                    // becomes the error.
                                    if (Method != ImportMessages.һ())
                                    {
                                        errorMessage = ReadFileDate(filePath,
                                                                    ef.MetadataSettings.FileCreatedDate,
                                                                    ref existingCreatedDate);
                                    }
                                    else
                                    {
                                        errorMessage = ImportMessages.cia();
                                    }
                                    if (string.IsNullOrEmpty(errorMessage))
                                    {
                                        // ToUniversalTime treats a date of Unspecified kind as
                                        // local time, so a read value such as 10:00 local becomes
                                        // its UTC equivalent.
                                        systemCreatedDate = existingCreatedDate.ToUniversalTime();
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseCustomDateValueColumn:
                                    createdDate = DateTime.MinValue;
                                    // With no properties at all, createdDate stays MinValue and no
                                    // error is raised, so no alternate is tried.
                                    if (itemProperties != null && itemProperties.Count > 0)
                                    {
                                        if (itemProperties.ContainsKey(ef.MetadataSettings.FileCreatedDate.ToLower()))
                                        {
                                            fileCreatedDate = itemProperties[ef.MetadataSettings.FileCreatedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            // For a missing column the current time is used as the
                                            // text to parse, and the missing-column message is
                                            // kept if that parse succeeds.
                                            fileCreatedDate = DateTime.Now.ToString();
                                            errorMessage = ImportMessages.bjy() + ef.MetadataSettings.FileCreatedDate + ImportMessages.cgx();
                                        }
                                        // The parse pattern is DateFormat, the
                                        // ImportMessages.beb() joiner and TimeFormat combined;
                                        // when it trims to empty, the value is parsed loosely in
                                        // the current culture instead of exactly in the invariant
                                        // culture.
                                        var dateTimeFormat = DateFormat + ImportMessages.beb() + TimeFormat;
                                        var isEmptyValue = fileCreatedDate == null || string.IsNullOrEmpty(fileCreatedDate.Trim());
                                        if (!isEmptyValue)
                                        {
                                            try
                                            {
                                                if (dateTimeFormat.Trim() == "")
                                                {
                                                    createdDate = DateTime.Parse(fileCreatedDate, CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    createdDate = DateTime.ParseExact(fileCreatedDate, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                                }
                                                // Leaving the switch here skips the cib assignment
                                                // below, so that message is reached only when the
                                                // column value is empty or whitespace.
                                                break;
                                            }
                                            catch (Exception ex)
                                            {
                                                // A failed parse names the exception, the column and
                                                // the raw value, and resets the date to MinValue
                                                // before the alternate handling.
                                                errorMessage = ImportMessages.chq() + ex.Message + ImportMessages.cgo() + ef.MetadataSettings.FileCreatedDate + ImportMessages.chr() + fileCreatedDate + ImportMessages.chs();
                                                createdDate = DateTime.MinValue;
                                                break;
                                            }
                                        }
                                        errorMessage = ImportMessages.cib();
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseSpecifiedDate:
                                    createdDate = DateTime.MinValue;
                                    try
                                    {
                                        // The fixed date from settings is parsed with current
                                        // culture rules, so its expected layout depends on the
                                        // machine's regional settings.
                                        createdDate = DateTime.Parse(ef.MetadataSettings.FileCreatedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        createdDate = DateTime.MinValue;
                                        errorMessage = ImportMessages.chq() + ex.Message + ImportMessages.chr() + ef.MetadataSettings.FileCreatedDate + ImportMessages.cal();
                                    }
                                    break;
                                case SystemDateUpdateOptions.UseCustomDateValueColumnOfDefaultFile:
                                    createdDate = DateTime.MinValue;
                                    fileCreatedDate = string.Empty;
                                    if (Method != ImportMessages.һ())
                                    {
                                        errorMessage = ReadCustomProperty(filePath,
                                                                          ef.MetadataSettings.FileCreatedDate,
                                                                          ref fileCreatedDate);
                                    }
                                    else
                                    {
                                        errorMessage = ImportMessages.cic();
                                    }
                                    // Unlike the column option, an empty property value here sets
                                    // no error and leaves createdDate at MinValue, so no alternate
                                    // is tried.
                                    var isEmptyColumnValue = fileCreatedDate == null || fileCreatedDate.Trim() == string.Empty;
                                    if (string.IsNullOrEmpty(errorMessage) && !isEmptyColumnValue)
                                    {
                                        // Same combined-pattern rule as the column option: exact
                                        // invariant parsing unless the pattern trims to empty.
                                        var columnDateTimeFormat = DateFormat + ImportMessages.beb() + TimeFormat;
                                        try
                                        {
                                            if (columnDateTimeFormat.Trim() == "")
                                            {
                                                createdDate = DateTime.Parse(fileCreatedDate, CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                createdDate = DateTime.ParseExact(fileCreatedDate, columnDateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            createdDate = DateTime.MinValue;
                                            errorMessage = ImportMessages.chq() + ex.Message + ImportMessages.cgo() + ef.MetadataSettings.FileCreatedDate + ImportMessages.chr() + fileCreatedDate + ImportMessages.chs();
                                        }
                                    }
                                    break;
                            }
                            // Any failure is logged first, then the alternate date is tried or a
                            // note takes the place of the error.
                            if (!string.IsNullOrEmpty(errorMessage))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cig(), errorMessage);
                                if (!string.Equals(ef.MetadataSettings.AlternateFileCreatedDate,
                                                   ImportMessages.cgp(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // Resetting to MinValue first means a failed alternate parse
                                    // returns MinValue rather than the value from the failed
                                    // option.
                                    createdDate = DateTime.MinValue;
                                    try
                                    {
                                        createdDate = DateTime.Parse(ef.MetadataSettings.AlternateFileCreatedDate,
                                                               CultureInfo.CurrentCulture);
                                        errorMessage = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                        createdDate = DateTime.MinValue;
                                        errorMessage = ImportMessages.chq() + ex.Message +
                                                       ImportMessages.cgo() + ef.MetadataSettings.AlternateFileCreatedDate +
                                                       ImportMessages.chs();
                                    }
                                    // A parsed alternate turns the message into a warning naming
                                    // the alternate date.
                                    if (string.IsNullOrEmpty(errorMessage))
                                    {
                                        errorMessage = ImportMessages.che() + ef.MetadataSettings.AlternateFileCreatedDate +
                                                       ImportMessages.cie();
                                        isErrorMessage = true;
                                    }
                                }
                                else
                                {
                                    // With no alternate configured, the warning names today's
                                    // short date, and createdDate keeps whatever the failed option
                                    // left, often MinValue.
                                    isErrorMessage = true;
                                    errorMessage = ImportMessages.che() + DateTime.Now.ToShortDateString() + ImportMessages.cie();
                                }
                            }
                            // Alternate parse failures and primary failures without a successful
                            // fallback go to the error field with the ImportMessages.cif() prefix;
                            // notes go to Warning.
                            if (!string.IsNullOrEmpty(errorMessage))
                            {
                                if (isErrorMessage)
                                {
                                    fileCreatedMetadata.Warning = errorMessage;
                                }
                                else
                                {
                                    fileCreatedMetadata.__nfe800b3a19080f2dcaeb7856 = CombinePath(ImportMessages.cif(), errorMessage);
                                }
                            }
                        }
                    }
                    else
                    {
                        fileCreatedMetadata.__nfe800b3a19080f2dcaeb7856 = CombinePath(ImportMessages.cif(),
                                                             fileMetadataStatus + ImportMessages.bnz());
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cig(), ex.Message);
            }
            // Both dates are written even after an exception, so callers always see FieldValue and
            // DestinationDateLocal set, with MinValue in DestinationDateLocal unless the
            // existing-date option succeeded.
            fileCreatedMetadata.FieldValue = createdDate;
            fileCreatedMetadata.DestinationDateLocal = systemCreatedDate;
            return fileCreatedMetadata;
        }
    }
}
