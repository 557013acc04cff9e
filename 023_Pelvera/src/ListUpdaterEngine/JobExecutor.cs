using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.DocKIT.AllList.Updating.ProcessManagement;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace ListUpdaterEngine
{
    using FolderItem = RemoteSiteModel.LibraryFolder;
    using FieldDefinition = RemoteSiteModel.RemoteListField;
    using DocumentItem = RemoteSiteModel.DocumentRecord;
    using ContentItem = RemoteSiteModel.ExportItem;
    using ContentTypeDefinition = RemoteSiteModel.ContentTypeInfo;
    using LoginNameParser = __nd696e69bc17857f94b8e2375.NTFSAttributeReader;
    using JobExecutorAllList = d;
    using IJobExecution = __nd696e69bc17857f94b8e2375.C0mct;

    /// <summary>
    /// Applies a bulk update's metadata to document library folders and files. Methods here record
    /// problems by merging messages into MetadataValidationMessage and raising ubryP, and they report through fields
    /// (fd, fw, ec, ey, ez) rather than return values.
    /// </summary>
    public class JobExecutor : JobExecutorAllList, IJobExecution
    {

        /// <summary>
        /// Checks whether Created By and Modified By are correct in the SharePoint environment.
        /// </summary>
        /// <param name="folder">The folder.</param>
        private void UpdateFolderCreatedAndModifiedBy(FolderItem folder)
        {
            string validationMessage = "";
            // The update goes ahead only when jv(false) returns exactly string.Empty. Any other
            // text, including null, skips both user updates and is recorded as the folder's error.
            validationMessage = jv(false);
            if (validationMessage == string.Empty)
            {
                string errorMessage = string.Empty;
                int userID = 0;
                string alternateUserError = string.Empty;
                string sourceUser = "";
                // Each block starts by resetting errorMessage, userID, alternateUserError, eg and
                // sourceUser. This keeps a Created By failure from carrying into the Modified By
                // check.
                if (this.fl.Metadata.ImportFolderCreatedBy)
                {
                    errorMessage = "";
                    userID = 0;
                    alternateUserError = string.Empty;
                    this.eg = false;
                    sourceUser = "";
                    // UseNull leaves userID at 0. Because the later write accepts userID >= 0, a
                    // blank Created By still reaches the write step with no error.
                    switch (this.fl.Metadata.FolderCreatedByOptions)
                    {
                        case SystemUserUpdateOptions.UseNull:
                            this.fa = "";
                            break;
                        case SystemUserUpdateOptions.Specific:
                            this.fa = this.fl.Metadata.FolderCreatedBy;
                            this.ey = this.fq.GetWeb().FindUserId(this.fa, UserIDQueryType.LoginName);
                            // Convert.ToInt32 throws on text that is not a number. No catch
                            // surrounds this method, so such a value stops the whole folder
                            // update.
                            userID = Convert.ToInt32(this.ey);
                            if (userID <= 0)
                            {
                                errorMessage = u.ajv() + TextUtilities.FilterQuoter.Quotes((object)this.fa);
                                break;
                            }
                            break;
                        case SystemUserUpdateOptions.UseTemplateProperty:
                            if (this.fe != null)
                            {
                                // When the lookup column is missing, an error is recorded but fa
                                // keeps its value from the previous folder. That stale login is
                                // then looked up and may overwrite the error below.
                                if (this.ImportedMetadataTable.Columns.Contains(this.fl.Metadata.FolderCreatedBy))
                                {
                                    this.fa = this.fe[this.fl.Metadata.FolderCreatedBy].ToString();
                                }
                                else
                                {
                                    errorMessage = u.aaq() + this.fl.Metadata.FolderCreatedBy + u.aar();
                                }
                                this.ey = this.fq.GetWeb().FindUserId(this.fa, UserIDQueryType.LoginName);
                                userID = Convert.ToInt32(this.ey);
                                if (userID <= 0)
                                {
                                    errorMessage = u.ajv() + TextUtilities.FilterQuoter.Quotes((object)this.fa);
                                    break;
                                }
                                break;
                            }
                            break;
                        default:
                            errorMessage = u.ajw() + this.fl.Metadata.FolderCreatedByOptions.ToString() + u.ajx();
                            break;
                    }
                    // The account captured here, before any fallback, is the one the user and
                    // domain mappings below match against.
                    sourceUser = this.fa;
                    // Fallbacks run only when there is an error, dv exists, and _taskType equals
                    // u.ua(). If any of these fails, the error stays as it is.
                    if (!(string.IsNullOrEmpty(errorMessage) || this.dv == null || this._taskType != u.ua()))
                    {
                        // Comparing against u.aiv() is treated as "no alternate configured". In
                        // that case only the u.ajl() note is appended, errorMessage stays
                        // non-empty, and eg stays false, so the mapping fallbacks below still run.
                        if (!string.Equals(this.dv.MetadataSettings.AlternateFolderCreatedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            this.ey = this.fq.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFolderCreatedBy, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ey);
                            if (userID <= 0)
                            {
                                alternateUserError = u.ajy() + TextUtilities.FilterQuoter.Quotes((object)this.dv.MetadataSettings.AlternateFolderCreatedBy);
                            }
                            // When the alternate account resolves, eg is set so the user and
                            // domain mappings are skipped. The original error text is kept, with
                            // the alternate noted after it.
                            if (string.IsNullOrEmpty(alternateUserError))
                            {
                                errorMessage = errorMessage + u.ajj() + this.dv.MetadataSettings.AlternateFolderCreatedBy + u.ajk();
                                this.eg = true;
                            }
                            else
                            {
                                // When the alternate account also fails, this message replaces
                                // everything built so far instead of being appended.
                                errorMessage = u.ajz() + this.dv.MetadataSettings.FolderCreatedBy + u.aka() + this.dv.MetadataSettings.AlternateFolderCreatedBy + u.akb();
                            }
                        }
                        else
                        {
                            errorMessage = errorMessage + u.ajl();
                        }
                        if (!(string.IsNullOrEmpty(errorMessage) || this.eg))
                        {
                            // Mapping fallback one matches sourceUser against the user template's
                            // Source entries, ignoring case, and the first match wins.
                            this.dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this.fl.Lookup.UserTemplateName, true, false);
                            List<MappingUsers> usersList = this.dx.PermissionsMapping.UsersList;
                            string destinationAccount = string.Empty;
                            foreach (MappingUsers user in usersList)
                            {
                                if (string.Equals(user.Source, sourceUser, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    destinationAccount = user.Destination;
                                    break;
                                }
                            }
                            if (!string.IsNullOrEmpty(destinationAccount))
                            {
                                // A matched mapping triggers a lookup of destinationAccount.
                                // Whatever that returns becomes userID.
                                this.ey = this.fq.GetWeb().FindUserId(destinationAccount, UserIDQueryType.LoginName);
                                userID = Convert.ToInt32(this.ey);
                            }
                            // If nothing matched, userID is whatever remained from the last
                            // lookup, and errorMessage is rewritten only when that value is still
                            // not positive.
                            if (userID <= 0)
                            {
                                errorMessage = u.ajz() + sourceUser + u.ajk();
                            }
                        }
                        if (!(string.IsNullOrEmpty(errorMessage) || this.eg))
                        {
                            // Mapping fallback two splits sourceUser into domain and user name,
                            // then compares the domain with each trimmed entry of a
                            // comma-separated Source list, ignoring case.
                            this.dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this.fl.Lookup.DomainTemplateName, false, true);
                            List<MappingDomains> domainsList = this.dx.PermissionsMapping.DomainsList;
                            string destinationUser = string.Empty;
                            LoginNameParser loginNameParser = new LoginNameParser();
                            string sourceDomain = loginNameParser.GetDomainName(sourceUser);
                            string sourceUserName = loginNameParser.umsqI(sourceUser);
                            foreach (MappingDomains domain in domainsList)
                            {
                                foreach (string domainName in domain.Source.Split(new char[] { ',' }))
                                {
                                    if (string.Equals(domainName.Trim(), sourceDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // If the destination contains u.xg(), the user name goes
                                        // in front and is joined with u.axt(). Otherwise the
                                        // destination domain comes first, joined with u.va().
                                        if (domain.Destination.Contains(u.xg()))
                                        {
                                            destinationUser = sourceUserName + u.axt() + domain.Destination;
                                            // This break exits only the inner split loop. Later
                                            // mappings that also match can overwrite
                                            // destinationUser, so the last matching mapping wins.
                                            break;
                                        }
                                        destinationUser = domain.Destination + u.va() + sourceUserName;
                                        break;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(destinationUser))
                            {
                                this.ey = this.fq.GetWeb().FindUserId(destinationUser, UserIDQueryType.LoginName);
                                userID = Convert.ToInt32(this.ey);
                            }
                            if (userID <= 0)
                            {
                                errorMessage = u.ajz() + sourceUser + u.ajk();
                            }
                        }
                    }
                    // The message is merged into the running folder log even when a fallback
                    // resolved the account, so the note about the substitution still gets
                    // reported.
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, errorMessage);
                    this.ubryP = this.ubryP || (this.MetadataValidationMessage != string.Empty);
                    if (folder.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        FieldDefinition createdByField = this.fq.GetListFields().GetByInternalNameOrTitle(u.έ());
                        // Both halves of this condition reduce to userID >= 0, so errorMessage has
                        // no effect here. A failed lookup whose ID is 0 or less than zero still
                        // writes when it is 0.
                        if ((string.IsNullOrEmpty(errorMessage) && userID >= 0) || userID >= 0)
                        {
                            // The value written is er, not ey or userID. The resolved ID is used
                            // only to decide whether to write.
                            folder.GetListItems().StageMetadataValue(createdByField, this.er);
                        }
                    }
                }
                // Modified By repeats the Created By flow using modifiedByAccount and ez. It also accepts
                // IncludeRunasAccount, which takes its login from the folder itself.
                if (this.fl.Metadata.ImportFolderModifiedBy)
                {
                    errorMessage = "";
                    userID = 0;
                    alternateUserError = string.Empty;
                    this.eg = false;
                    sourceUser = "";
                    switch (this.fl.Metadata.FolderModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.UseNull:
                            this.modifiedByAccount = "";
                            break;
                        case SystemUserUpdateOptions.Specific:
                            this.modifiedByAccount = this.fl.Metadata.FolderModifiedBy;
                            this.ez = this.fq.GetWeb().FindUserId(this.modifiedByAccount, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ez);
                            if (userID <= 0)
                            {
                                errorMessage = u.akc() + TextUtilities.FilterQuoter.Quotes((object)this.modifiedByAccount);
                                break;
                            }
                            break;
                        case SystemUserUpdateOptions.UseTemplateProperty:
                            if (this.fe != null)
                            {
                                if (this.ImportedMetadataTable.Columns.Contains(this.fl.Metadata.FolderModifiedBy))
                                {
                                    this.modifiedByAccount = this.fe[this.fl.Metadata.FolderModifiedBy].ToString();
                                }
                                else
                                {
                                    errorMessage = u.aaq() + this.fl.Metadata.FolderModifiedBy + u.aar();
                                }
                                this.ez = this.fq.GetWeb().FindUserId(this.modifiedByAccount, UserIDQueryType.LoginName);
                                userID = Convert.ToInt32(this.ez);
                                if (userID <= 0)
                                {
                                    errorMessage = u.akc() + TextUtilities.FilterQuoter.Quotes((object)this.modifiedByAccount);
                                    break;
                                }
                                break;
                            }
                            break;
                        case SystemUserUpdateOptions.IncludeRunasAccount:
                            this.modifiedByAccount = folder.GetLastModifiedBy();
                            this.ez = this.fq.GetWeb().FindUserId(this.modifiedByAccount, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ez);
                            if (userID <= 0)
                            {
                                errorMessage = u.akc() + TextUtilities.FilterQuoter.Quotes((object)this.modifiedByAccount);
                                break;
                            }
                            break;
                        default:
                            errorMessage = u.ajw() + this.fl.Metadata.FolderModifiedByOptions.ToString() + u.akd();
                            break;
                    }
                    sourceUser = this.modifiedByAccount;
                    if (!(string.IsNullOrEmpty(errorMessage) || this.dv == null || this._taskType != u.ua()))
                    {
                        if (!string.Equals(this.dv.MetadataSettings.AlternateFolderModifiedBy, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            this.ez = this.fq.GetWeb().FindUserId(this.dv.MetadataSettings.AlternateFolderModifiedBy, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ez);
                            if (userID <= 0)
                            {
                                alternateUserError = u.ake() + TextUtilities.FilterQuoter.Quotes((object)this.dv.MetadataSettings.AlternateFolderModifiedBy);
                            }
                            if (string.IsNullOrEmpty(alternateUserError))
                            {
                                this.eg = true;
                                errorMessage = errorMessage + u.ajj() + this.dv.MetadataSettings.AlternateFolderModifiedBy + u.ajk();
                            }
                            else
                            {
                                errorMessage = u.akf() + this.dv.MetadataSettings.FolderModifiedBy + u.aka() + this.dv.MetadataSettings.AlternateFolderModifiedBy + u.akg();
                            }
                        }
                        else
                        {
                            errorMessage = errorMessage + u.ajl();
                        }
                        if (!(string.IsNullOrEmpty(errorMessage) || this.eg))
                        {
                            this.dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this.fl.Lookup.UserTemplateName, true, false);
                            List<MappingUsers> usersList = this.dx.PermissionsMapping.UsersList;
                            string destinationAccount = string.Empty;
                            foreach (MappingUsers user in usersList)
                            {
                                if (string.Equals(user.Source, sourceUser, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    destinationAccount = user.Destination;
                                    break;
                                }
                            }
                            // Unlike Created By, this lookup always runs. When no user mapping
                            // matched, it looks up an empty string, and that result replaces
                            // userID.
                            this.ez = this.fq.GetWeb().FindUserId(destinationAccount, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ez);
                            if (userID <= 0)
                            {
                                errorMessage = u.akf() + sourceUser + u.ajk();
                            }
                        }
                        if (!(string.IsNullOrEmpty(errorMessage) || this.eg))
                        {
                            this.dx = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(this.fl.Lookup.DomainTemplateName, false, true);
                            List<MappingDomains> domainsList = this.dx.PermissionsMapping.DomainsList;
                            string destinationUser = string.Empty;
                            LoginNameParser loginNameParser = new LoginNameParser();
                            string sourceDomain = loginNameParser.GetDomainName(sourceUser);
                            string sourceUserName = loginNameParser.umsqI(sourceUser);
                            foreach (MappingDomains domain in domainsList)
                            {
                                foreach (string domainName in domain.Source.Split(new char[] { ',' }))
                                {
                                    if (string.Equals(domainName.Trim(), sourceDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (domain.Destination.Contains(u.xg()))
                                        {
                                            destinationUser = sourceUserName + u.axt() + domain.Destination;
                                            break;
                                        }
                                        destinationUser = domain.Destination + u.va() + sourceUserName;
                                        break;
                                    }
                                }
                            }
                            // This lookup runs even when no domain matched, so destinationUser may
                            // be empty. The result replaces userID.
                            this.ez = this.fq.GetWeb().FindUserId(destinationUser, UserIDQueryType.LoginName);
                            userID = Convert.ToInt32(this.ez);
                            if (userID <= 0)
                            {
                                errorMessage = u.akf() + sourceUser + u.ajk();
                            }
                        }
                    }
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, errorMessage);
                    this.ubryP = this.ubryP || (this.MetadataValidationMessage != string.Empty);
                    if (folder.GetWeb().__n3bb7b983834f2523ff7a01f9())
                    {
                        FieldDefinition modifiedByField = this.fq.GetListFields().GetByInternalNameOrTitle(u.ΰ());
                        if ((string.IsNullOrEmpty(errorMessage) && userID >= 0) || userID >= 0)
                        {
                            // Writes es, then returns. This is the last step, so the return only
                            // skips the end of the method.
                            folder.GetListItems().StageMetadataValue(modifiedByField, this.es);
                            return;
                        }
                    }
                }
            }
            else
            {
                // Validation failed, so only the validation text is logged and neither user field
                // is touched.
                this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, validationMessage);
                this.ubryP = this.ubryP || this.MetadataValidationMessage != string.Empty;
            }
        }

        /// <summary>
        /// Checks one field's value. Missing required values set requiredValueMissing, which is
        /// never cleared, so one flag can collect across calls. Messages are appended to the shared
        /// builder. additionalMessage is always appended in finally, even after an exception.
        /// </summary>
        private void CheckRequiredField(FieldDefinition field, string choiceValues, string fieldValue, string additionalMessage, StringBuilder messages, ref bool requiredValueMissing)
        {
            bool isContentTypeField = false;
            try
            {
                // With no content type chosen (fw null), every field is checked and the field's
                // own required flag is used. With a content type, only its fields are checked, and
                // each one is treated as required.
                if (this.fw == null)
                {
                    isContentTypeField = true;
                }
                else
                {
                    isContentTypeField = this.fw.FieldNames.Contains(field.GetInternalName());
                }
                bool choiceValuesHandled = false;
                // For choice-type fields already tracked in fp.awe, each new non-blank value from
                // choiceValues is added, trimmed, to the known list. This change lasts beyond the
                // call.
                if (field.GetFieldTypeName() == u.za() || field.GetFieldTypeName() == u.zb())
                {
                    if (this.fp.awe.ContainsKey(field))
                    {
                        StringCollection knownValues = this.fp.awe[field];
                        foreach (string value in TextUtilities.FieldNameEncoder.disuv(choiceValues))
                        {
                            if (!(string.IsNullOrEmpty(value.Trim()) || this.ContainsIgnoringCase(knownValues, value)))
                            {
                                knownValues.Add(value.Trim());
                            }
                        }
                        // A choice value counts as empty after removing every u.ajs() and
                        // trimming. It counts as missing only when the field has no default
                        // (GetDefaultValue empty).
                        if (isContentTypeField && (((this.fw == null) ? field.IsValueRequired() : true) && ((field.GetDefaultValue() == string.Empty) && (fieldValue.Replace(u.ajs(), "").Trim() == string.Empty))))
                        {
                            requiredValueMissing = true;
                            messages.AppendLine(u.zh() + field.GetDisplayName() + u.ajt());
                        }
                        choiceValuesHandled = true;
                    }
                }
                // Fields of type u.xt() or u.υ() are never reported missing. Other fields need
                // fieldValue to be exactly empty, with no trimming.
                if (!choiceValuesHandled)
                {
                    string fieldType = field.GetFieldTypeName();
                    if (fieldType != u.xt() && fieldType != u.υ())
                    {
                        if (isContentTypeField)
                        {
                            bool isRequired = (this.fw == null) ? field.IsValueRequired() : true;
                            if ((isRequired && (field.GetDefaultValue() == string.Empty)) && (fieldValue == string.Empty))
                            {
                                requiredValueMissing = true;
                                messages.AppendLine(u.zh() + field.GetDisplayName() + u.ajt());
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Errors are logged but not thrown, so a failed check reports nothing missing for
                // this field.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aju(), exception.Message);
            }
            finally
            {
                if (additionalMessage != string.Empty)
                {
                    // Puts a blank line between existing messages and the additional message.
                    if (messages.Length != 0)
                    {
                        messages.AppendLine();
                    }
                    messages.AppendLine(additionalMessage);
                }
            }
        }

        /// <summary>
        /// Returns true only when the list-level count from fq equals 1 and the file content type
        /// that gets chosen has an ID starting with u.ajr(), ignoring case. Nothing is applied
        /// here.
        /// </summary>
        private bool HasFileContentTypeIdPrefix()
        {
            bool result = false;
            ContentTypeDefinition contentType = null;
            if (this.fq.__n44743630dc4ac83e8f128480() == 1)
            {
                try
                {
                    // The UseTemplateProperty option is not handled here, so it always gives
                    // false.
                    switch (this.fl.Metadata.FileContentTypeOption)
                    {
                        case ContentTypeOptions.Default:
                            if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                            {
                                contentType = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;

                        case ContentTypeOptions.Specific:
                            contentType = this.FindContentType(this.fl.Metadata.FileContentType);
                            break;

                        case ContentTypeOptions.LookupRowColumnValue:
                            // Only the first lookup row is used. With no rows, the list's first
                            // content type is used, or null when the list has none.
                            DataRow[] lookupRows = this.ik(string.Empty);
                            DataRow lookupRow = null;
                            if (((lookupRows != null) && (lookupRows.Length > 0)))
                            {
                                lookupRow = lookupRows[0];
                            }
                            if (lookupRow != null)
                            {
                                string contentTypeName = lookupRow[this.fl.Metadata.FileContentType].ToString();
                                contentType = this.FindContentType(contentTypeName);
                            }
                            else if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                            {
                                contentType = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            else
                            {
                                contentType = null;
                            }
                            break;
                    }
                }
                catch (Exception exception)
                {
                    result = false;
                    contentType = null;
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ajq(), exception.Message);
                }
                finally
                {
                    // This runs in finally, so it overrides the false set in catch. A content type
                    // chosen before the exception can still give true.
                    result = ((contentType != null) && contentType.Id.StartsWith(u.ajr(), StringComparison.InvariantCultureIgnoreCase));
                }
            }
            return result;
        }

        /// <summary>
        /// Matches by name, ignoring case and trimming only the requested name. Returns the first
        /// match, or null when the name is null, nothing matches, or enumeration throws.
        /// </summary>
        private ContentTypeDefinition FindContentType(string contentTypeName)
        {
            ContentTypeDefinition result = null;
            try
            {
                result = null;
                if (contentTypeName != null)
                {
                    foreach (ContentTypeDefinition contentType in this.fq.GetContentTypes())
                    {
                        if (string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, CultureInfo.InvariantCulture) == 0)
                        {
                            result = contentType;
                            break;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                result = null;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.ajp(), exception.Message);
            }
            return result;
        }

        /// <summary>
        /// Chooses and applies a file's content type. fd holds the error text and ec is set when fd
        /// is not empty. fd is not cleared first, so Default keeps the text from the previous call.
        /// </summary>
        private void ApplyContentType(DocumentItem file)
        {
            try
            {
                switch (this.fl.Metadata.FileContentTypeOption)
                {
                    case ContentTypeOptions.Default:
                        if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                        {
                            this.fw = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                        }
                        break;

                    case ContentTypeOptions.UseTemplateProperty:
                        // ku evaluates the u.ajf() template function against row fe and returns
                        // extra detail in _FunctionerrorMessage, which this overload does not report.
                        string functionContentType = this.ku(u.ajf(), this.fe, false, out this._FunctionerrorMessage);
                        this.AddContentTypeSource(functionContentType, ContentTypeSource.Function);
                        this.fd = this.ApplyContentType(file, functionContentType);
                        break;

                    case ContentTypeOptions.Specific:
                        this.AddContentTypeSource(this.fl.Metadata.FileContentType, ContentTypeSource.Specific);
                        this.fd = this.ApplyContentType(file, this.fl.Metadata.FileContentType);
                        break;

                    case ContentTypeOptions.LookupRowColumnValue:
                        if (this.fe != null)
                        {
                            string lookupContentType = string.Empty;
                            if (this.ImportedMetadataTable.Columns.Contains(this.fl.Metadata.FileContentType))
                            {
                                lookupContentType = this.fe[this.fl.Metadata.FileContentType].ToString();
                                this.AddContentTypeSource(lookupContentType, ContentTypeSource.LookupFile);
                                this.fd = this.ApplyContentType(file, lookupContentType);
                            }
                            else
                            {
                                // The lookup column is missing, so nothing is applied and the
                                // column name becomes the error.
                                this.fd = u.aaq() + this.fl.Metadata.FileContentType + u.aar();
                            }
                        }
                        else if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                        {
                            this.fw = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                        }
                        else
                        {
                            this.fw = null;
                        }
                        break;

                    default:
                        this.fd = u.ajh() + this.fl.Metadata.FileContentTypeOption.ToString() + u.aji();
                        break;
                }
                // Fallback to the alternate content type, under the same conditions as the user
                // fallback.
                if (!(string.IsNullOrEmpty(this.fd) || this.dv == null || this._taskType != u.ua()))
                {
                    if (!string.Equals(this.dv.MetadataSettings.AlternateFileContentType, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        string alternateContentType = this.dv.MetadataSettings.AlternateFileContentType;
                        this.AddContentTypeSource(alternateContentType, ContentTypeSource.LookupFile);
                        this.fd = this.ApplyContentType(file, alternateContentType);
                        // When the alternate applies cleanly, fd is empty, so this adds the
                        // substitution note. When it also fails, only the alternate's error is
                        // kept.
                        if (string.IsNullOrEmpty(this.fd))
                        {
                            this.fd = this.fd + u.ajj() + this.dv.MetadataSettings.AlternateFileContentType + u.ajk();
                        }
                    }
                    else
                    {
                        this.fd = this.fd + u.ajl();
                    }
                }
            }
            catch (Exception exception)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ajo(), exception.Message);
            }
            // fd must not be null here. null != string.Empty would count as an error.
            this.ec = this.fd != string.Empty;
        }

        /// <summary>
        /// Shared path for list items. isFolder selects the folder or file options. Unlike the
        /// DocumentItem overload, this one also merges fd into the folder log.
        /// </summary>
        private void ApplyContentType(ContentItem item, bool isFolder)
        {
            string functionContentType = "";
            try
            {
                if (isFolder)
                {
                    switch (this.fl.Metadata.FolderContentTypeOption)
                    {
                        case ContentTypeOptions.Default:
                            if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                            {
                                this.fw = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;

                        case ContentTypeOptions.Specific:
                            this.AddContentTypeSource(this.fl.Metadata.FolderContentType, ContentTypeSource.Specific);
                            this.fd = this.ApplyContentType(item, this.fl.Metadata.FolderContentType, isFolder);
                            break;

                        case ContentTypeOptions.UseTemplateProperty:
                            functionContentType = this.ku(u.ajf(), this.fe, false, out this._FunctionerrorMessage);
                            this.AddContentTypeSource(functionContentType, ContentTypeSource.Function);
                            this.fd = this.ApplyContentType(item, functionContentType, isFolder);
                            // Adds the template function's detail (_FunctionerrorMessage) to the message using
                            // the u.ajg() format. This also happens when ApplyContentType succeeded.
                            this.fd = string.Format(u.ajg(), this.fd, this._FunctionerrorMessage);
                            break;

                        case ContentTypeOptions.LookupRowColumnValue:
                            if (this.fe != null)
                            {
                                if (this.ImportedMetadataTable.Columns.Contains(this.fl.Metadata.FolderContentType))
                                {
                                    this.fc = this.fe[this.fl.Metadata.FolderContentType].ToString();
                                    this.AddContentTypeSource(this.fc, ContentTypeSource.LookupFile);
                                    this.fd = this.ApplyContentType(item, this.fc, isFolder);
                                }
                                else
                                {
                                    this.fd = u.aaq() + this.fl.Metadata.FolderContentType + u.aar();
                                }
                                break;
                            }
                            // With no lookup row, fw is cleared and fd is left as it was.
                            this.fw = null;
                            break;

                        default:
                            this.fd = u.ajh() + this.fl.Metadata.FolderContentTypeOption.ToString() + u.aji();
                            break;
                    }
                    if (!(string.IsNullOrEmpty(this.fd) || this.dv == null || this._taskType != u.ua()))
                    {
                        if (!string.Equals(this.dv.MetadataSettings.AlternateFolderContentType, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            string alternateContentType = this.dv.MetadataSettings.AlternateFolderContentType;
                            this.AddContentTypeSource(alternateContentType, ContentTypeSource.LookupFile);
                            this.fd = this.ApplyContentType(item, alternateContentType, isFolder);
                            if (string.IsNullOrEmpty(this.fd))
                            {
                                this.fd = this.fd + u.ajj() + this.dv.MetadataSettings.AlternateFolderContentType + u.ajk();
                            }
                        }
                        else
                        {
                            this.fd = this.fd + u.ajl();
                        }
                    }
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, this.fd);
                    this.ubryP = this.ubryP || (this.MetadataValidationMessage != string.Empty);
                }
                else
                {
                    // The file branch does not call AddContentTypeSource before ApplyContentType, unlike the folder
                    // branch, and it has no default case. An unknown option therefore leaves fd as
                    // it was.
                    switch (this.fl.Metadata.FileContentTypeOption)
                    {
                        case ContentTypeOptions.Default:
                            if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                            {
                                this.fw = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            break;

                        case ContentTypeOptions.Specific:
                            this.fd = this.ApplyContentType(item, this.fl.Metadata.FileContentType, isFolder);
                            break;

                        case ContentTypeOptions.UseTemplateProperty:
                            this.fd = this.ApplyContentType(item, this.ku(u.ajf(), this.fe, false, out this._FunctionerrorMessage), isFolder);
                            this.fd = string.Format(u.ajg(), this.fd, this._FunctionerrorMessage);
                            break;

                        case ContentTypeOptions.LookupRowColumnValue:
                            if (this.fe != null)
                            {
                                // There is no check that the column exists. A missing column
                                // throws, and the exception is only logged.
                                string lookupContentType = this.fe[this.fl.Metadata.FileContentType].ToString();
                                this.fd = this.ApplyContentType(item, lookupContentType, isFolder);
                            }
                            else if (((this.fq.GetContentTypes() != null) && (this.fq.GetContentTypes().Count > 0)))
                            {
                                this.fw = this.fq.GetContentTypes().GetByInternalNameOrTitle(0);
                            }
                            else
                            {
                                this.fw = null;
                            }
                            break;
                    }
                    if (!(string.IsNullOrEmpty(this.fd) || this.dv == null || this._taskType != u.ua()))
                    {
                        if (!string.Equals(this.dv.MetadataSettings.AlternateFileContentType, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            string alternateContentType = this.dv.MetadataSettings.AlternateFileContentType;
                            this.AddContentTypeSource(alternateContentType, ContentTypeSource.LookupFile);
                            this.fd = this.ApplyContentType(item, alternateContentType, isFolder);
                            if (string.IsNullOrEmpty(this.fd))
                            {
                                this.fd = this.fd + u.ajj() + this.dv.MetadataSettings.AlternateFileContentType + u.ajk();
                            }
                        }
                        else
                        {
                            this.fd = this.fd + u.ajl();
                        }
                    }
                    this.MetadataValidationMessage = this.kp(this.MetadataValidationMessage, this.fd);
                    this.ubryP = this.ubryP || (this.MetadataValidationMessage != string.Empty);
                }
            }
            catch (Exception exception)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ajn(), exception.Message);
            }
            this.ec = this.fd != string.Empty;
        }

        /// <summary>
        /// Folder overload. Default clears fw instead of choosing the list's first content type,
        /// and the fallback reports ContentTypeSource.Specific instead of LookupFile.
        /// </summary>
        private void ApplyContentType(FolderItem folder)
        {
            string functionContentType = "";
            try
            {
                switch (this.fl.Metadata.FolderContentTypeOption)
                {
                    case ContentTypeOptions.Default:
                        this.fw = null;
                        break;

                    case ContentTypeOptions.Specific:
                        this.AddContentTypeSource(this.fl.Metadata.FolderContentType, ContentTypeSource.Specific);
                        this.fd = this.ApplyContentType(folder, this.fl.Metadata.FolderContentType);
                        break;

                    case ContentTypeOptions.UseTemplateProperty:
                        functionContentType = this.ku(u.ajf(), this.fe, false, out this._FunctionerrorMessage);
                        this.AddContentTypeSource(functionContentType, ContentTypeSource.Function);
                        this.fd = this.ApplyContentType(folder, functionContentType);
                        this.fd = string.Format(u.ajg(), this.fd, this._FunctionerrorMessage);
                        break;

                    case ContentTypeOptions.LookupRowColumnValue:
                        if (this.fe != null)
                        {
                            if (this.ImportedMetadataTable.Columns.Contains(this.fl.Metadata.FolderContentType))
                            {
                                this.fc = this.fe[this.fl.Metadata.FolderContentType].ToString();
                                this.AddContentTypeSource(this.fc, ContentTypeSource.LookupFile);
                                this.fd = this.ApplyContentType(folder, this.fc);
                            }
                            else
                            {
                                this.fd = u.aaq() + this.fl.Metadata.FolderContentType + u.aar();
                            }
                        }
                        else
                        {
                            this.fw = null;
                        }
                        break;

                    default:
                        this.fd = u.ajh() + this.fl.Metadata.FolderContentTypeOption.ToString() + u.aji();
                        break;
                }
                if (!(string.IsNullOrEmpty(this.fd) || this.dv == null || this._taskType != u.ua()))
                {
                    if (!string.Equals(this.dv.MetadataSettings.AlternateFolderContentType, u.aiv(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        string alternateContentType = this.dv.MetadataSettings.AlternateFolderContentType;
                        this.AddContentTypeSource(alternateContentType, ContentTypeSource.Specific);
                        this.fd = this.ApplyContentType(folder, alternateContentType);
                        if (string.IsNullOrEmpty(this.fd))
                        {
                            this.fd = this.fd + u.ajj() + this.dv.MetadataSettings.AlternateFolderContentType + u.ajk();
                        }
                    }
                    else
                    {
                        this.fd = this.fd + u.ajl();
                    }
                }
            }
            catch (Exception exception)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ajm(), exception.Message);
            }
            this.ec = this.fd != string.Empty;
        }
    }
}
