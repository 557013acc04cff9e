/*
 * Runs the per-item steps of an import from local files into a remote list. It uploads a file and
 * turns a failure into a message, and writes created-by and modified-by through the metadata
 * service. It reads OLE document properties, the NTFS owner and file dates from a source file, and
 * resolves source account names to remote user ids through user and then domain mappings. It
 * builds status texts for dates, users and approval, and turns share or NTFS permissions into
 * mapped user lists. Each reader returns an error text that is empty on success and hands its
 * value back through a ref parameter. The three property readers call CloseDocumentProperties in
 * finally, even when opening failed and properties is null. The methods share userMappings,
 * domainMappings, importOptions, metadataService, detailedStatus and accountHelper, and
 * ApplyNtfsPermissions replaces accountSids on each call that maps permissions.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.IO;
using Contracts;
using DSOFile;
using Export.Data;
using RemoteSiteModel;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.DocKITListManagement12;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Returns the result of file.Upload(). An exception is swallowed and counts as a failed
        /// upload. errorMessage is written only on failure and is left untouched on success.
        /// </summary>
        private bool TryImportFile(ContentFile file, ref string errorMessage)
        {
            bool num = true;
            string str = string.Empty;
            try
            {
                try
                {
                    num = file.Upload();
                }
                catch (Exception exception)
                {
                    // The exception text is kept so the finally block can add it after the generic
                    // failure message.
                    str = exception.Message;
                    num = false;
                }
            }
            finally
            {
                // The finally block runs after the catch, so both a false return from Upload and a
                // thrown exception produce the import-failed message. Only the thrown case carries
                // a detail after ErrorDetailSeparator.
                if (!num)
                {
                    errorMessage = ImportMessages.ImportFailedMessage();
                    if (str != string.Empty)
                    {
                        errorMessage = errorMessage + ImportMessages.ErrorDetailSeparator() + str;
                    }
                }
            }
            return num;
        }

        /// <summary>
        /// Returns true on every path, since num is never reassigned. Nothing is written unless a
        /// metadata service exists that reports UpdatesSystemUsers and importOptions is set.
        /// Exceptions from UpdateItemMetadata are not caught here.
        /// </summary>
        private bool ApplyCreatedModifiedBy(ContentFile file, string createdBy, string modifiedBy)
        {
            bool num = true;
            if (this.metadataService != null && this.metadataService.UpdatesSystemUsers)
            {
                // The mapped user ids are tested against the not-found marker and against empty.
                // When either one passes, the metadata service is asked to write the created-by and
                // modified-by values.
                if ((!string.Equals(createdBy, ImportMessages.UserNotFoundId(), StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(createdBy)) || (!string.Equals(modifiedBy, ImportMessages.UserNotFoundId(), StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(modifiedBy)))
                {
                    // With importOptions null, no update is sent even when one of the user ids
                    // passed the test above.
                    if (this.importOptions != null)
                    {
                        SPMetadataUpdateDetails details;
                        details = new SPMetadataUpdateDetails();
                        details.UpdateType = SPMetadataUpdateType.UpdateSystemUsers;
                        // Picks which system user fields are updated. Both settings on gives both
                        // flags, and only created-by gives UpdateCreatedBy. Every other case falls
                        // to UpdateLastModifiedBy, including the one where neither setting is on.
                        if (this.importOptions.MetadataSettings.ImportFileCreatedBy && this.importOptions.MetadataSettings.ImportFileModifiedBy)
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if (this.importOptions.MetadataSettings.ImportFileCreatedBy)
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        // Both ids are sent whatever the update type. Because the test above needs
                        // only one usable id, the other one may still be empty or the not-found
                        // id.
                        details.CreatedBy = createdBy;
                        details.ModifiedBy = modifiedBy;
                        // The item is addressed by the id of the uploaded file, so this has to run
                        // after a successful upload.
                        this.metadataService.UpdateItemMetadata(file.GetItemId(), details, this.metadataService.ListName);
                    }
                }
            }
            return num;
        }

        /// <summary>
        /// Reads one custom OLE property into propertyValue as a string and returns an error text,
        /// which is empty when the read worked. Errors go to the error log only from the catch
        /// branch. The unreadable-properties branch returns a message without logging it.
        /// </summary>
        private string ReadCustomProperty(string filePath, string propertyName, ref string propertyValue)
        {
            _OleDocumentProperties properties = null;
            CustomProperty customProperty = null;
            StringBuilder builder = new StringBuilder();
            try
            {
                try
                {
                    // When OpenDocumentProperties throws, the reset of propertyValue on the next
                    // line never runs, so the caller's old value survives.
                    properties = this.OpenDocumentProperties(filePath);
                    propertyValue = string.Empty;
                    if ((properties != null) && this.CanReadCustomProperties(properties))
                    {
                        // An exception from the indexer or from converting the value with ToString
                        // lands in the catch below. propertyValue then stays empty.
                        customProperty = properties.CustomProperties[propertyName];
                        propertyValue = customProperty.Value.ToString();
                    }
                    else
                    {
                        // Properties that failed to open or cannot be read give an empty value and
                        // a message naming the property and the file.
                        builder.Append(ImportMessages.PropertyUnreadablePrefix() + propertyName + ImportMessages.PropertyUnreadableInfix() + filePath);
                    }
                }
                catch (Exception exception)
                {
                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                    builder.Append(exception.Message);
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ReadCustomPropertyLogEntry(), new object[] { ImportMessages.ReadCustomPropertyLogContext(), builder.ToString() });
                }
            }
            finally
            {
                // Closing runs on every path, including after an exception, and it receives null
                // when opening failed.
                customProperty = null;
                this.CloseDocumentProperties(properties);
            }
            // An empty builder means success. Callers get string.Empty rather than an empty
            // builder result.
            if (builder.Length == 0)
            {
                return string.Empty;
            }
            return builder.ToString();
        }

        /// <summary>
        /// Reads a named property into propertyValue and returns an error text that is empty on
        /// success. FileOwner is read from the file system ACL. Author, LastSavedBy and Manager
        /// come from the OLE summary properties, and any other name gives an empty value.
        /// </summary>
        private string ReadDocumentProperty(string filePath, string propertyName, ref string propertyValue)
        {
            _OleDocumentProperties properties = null;
            StringBuilder builder = new StringBuilder();
            string str = "";
            try
            {
                try
                {
                    propertyValue = "";
                    // A null propertyName skips the owner branch. Since it matches none of the
                    // summary names either, it ends with an empty value.
                    if (propertyName != null && propertyName == ImportMessages.FileOwnerProperty())
                    {
                        // GetFileOwner returns its own error text, which becomes the whole result
                        // for this branch.
                        str = this.GetFileOwner(filePath, ref propertyValue);
                        if (!string.IsNullOrEmpty(str))
                        {
                            builder.Append(str);
                        }
                    }
                    else
                    {
                        propertyValue = "";
                        properties = this.OpenDocumentProperties(filePath);
                        if (properties != null)
                        {
                            if (propertyName == ImportMessages.AuthorProperty())
                            {
                                // When summary properties cannot be read, the value is empty and
                                // no exception is raised. The check at the end of this branch then
                                // decides whether that counts as an error.
                                propertyValue = this.CanReadSummaryProperties(properties) ? properties.SummaryProperties.Author : string.Empty;
                            }
                            else if (propertyName == ImportMessages.LastSavedByProperty())
                            {
                                propertyValue = this.CanReadSummaryProperties(properties) ? properties.SummaryProperties.LastSavedBy : string.Empty;
                            }
                            else if (propertyName == ImportMessages.ManagerProperty())
                            {
                                propertyValue = this.CanReadSummaryProperties(properties) ? properties.SummaryProperties.Manager : string.Empty;
                            }
                            else
                            {
                                propertyValue = "";
                            }
                            // An empty value is reported only for files that are not OLE files. An
                            // OLE file with a blank Author, or a name this method does not know,
                            // returns an empty value with an empty error.
                            if (string.IsNullOrEmpty(propertyValue) && !properties.IsOleFile)
                            {
                                builder.Append(ImportMessages.PropertyUnreadablePrefix() + propertyName + ImportMessages.PropertyUnreadableInfix() + filePath);
                            }
                        }
                        else
                        {
                            // A file whose properties could not be opened is logged here, but the
                            // builder stays empty. The caller therefore sees success with an empty
                            // value.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ReadDocumentPropertyLogEntry(), new object[] { ImportMessages.OpenPropertiesFailedContext(), filePath });
                        }
                    }
                }
                catch (Exception exception)
                {
                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                    builder.Append(exception.Message);
                    // The log entry carries the same text that is returned, the file prefix
                    // followed by the exception message.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ReadDocumentPropertyLogEntry(), builder.ToString());
                }
            }
            finally
            {
                this.CloseDocumentProperties(properties);
            }
            if (builder.Length == 0)
            {
                return string.Empty;
            }
            return builder.ToString();
        }

        /// <summary>
        /// Reads the owner of filePath from its NTFS security descriptor, translated to an
        /// NTAccount name, into owner. It returns an error text or an empty string. A missing file
        /// is not an error inside the try, and the empty owner then produces the
        /// FileOwnerUnavailable text.
        /// </summary>
        private string GetFileOwner(string filePath, ref string owner)
        {
            FileInfo info = null;
            FileSystemSecurity security = null;
            IdentityReference reference = null;
            string str = string.Empty;
            try
            {
                try
                {
                    owner = string.Empty;
                    info = new FileInfo(filePath);
                    if (info.Exists)
                    {
                        security = info.GetAccessControl(AccessControlSections.Owner);
                        // Translating the owner SID to an account name throws when the SID cannot
                        // be mapped, for example a deleted account. The catch handles that like
                        // any other failure.
                        reference = security.GetOwner(typeof(NTAccount));
                        owner = reference.Value;
                    }
                }
                catch (Exception exception)
                {
                    str = exception.Message;
                    // Failures here go to the warning log rather than the error log and are also
                    // returned through str.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.WarningLogSource(), ImportMessages.FileOwnerLogEntry(), new object[] { filePath, exception.Message });
                }
            }
            finally
            {
                info = null;
                security = null;
                reference = null;
            }
            // An exception message takes precedence. The unavailable text is used only when
            // nothing threw but no owner was found.
            if (!string.IsNullOrEmpty(str))
            {
                str = string.Format(ImportMessages.FileOwnerErrorFormat(), str);
            }
            else if (string.IsNullOrEmpty(owner))
            {
                str = ImportMessages.FileOwnerUnavailable();
            }
            return str;
        }

        /// <summary>
        /// Fills fileDate and returns an error text that is empty on success. The file system
        /// created and modified dates come from File, which gives local times and does not throw
        /// for a missing file. The OLE summary dates come from the document properties.
        /// </summary>
        private string ReadFileDate(string filePath, string dateProperty, ref DateTime fileDate)
        {
            _OleDocumentProperties properties = null;
            StringBuilder builder = new StringBuilder();
            try
            {
                try
                {
                    // In the two file system branches fileDate is overwritten directly. In the OLE
                    // branch it is first reset to DateTime.MinValue, so every failure there leaves
                    // MinValue.
                    if (dateProperty != null && dateProperty == ImportMessages.FileCreatedDateProperty())
                    {
                        fileDate = File.GetCreationTime(filePath);
                    }
                    else if (dateProperty != null && dateProperty == ImportMessages.FileModifiedDateProperty())
                    {
                        fileDate = File.GetLastWriteTime(filePath);
                    }
                    else
                    {
                        fileDate = DateTime.MinValue;
                        properties = this.OpenDocumentProperties(filePath);
                        if ((properties != null) && this.CanReadSummaryProperties(properties))
                        {
                            if (dateProperty != null && dateProperty == ImportMessages.DateCreatedProperty())
                            {
                                // An unset summary date is reported as DateNotSetMessage, and
                                // fileDate stays MinValue. A value that is not a DateTime makes
                                // the cast throw, which the catch reports.
                                if (properties.SummaryProperties.DateCreated != null)
                                {
                                    fileDate = (DateTime) properties.SummaryProperties.DateCreated;
                                }
                                else
                                {
                                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                                    builder.Append(ImportMessages.DateNotSetMessage());
                                }
                            }
                            else if (dateProperty != null && dateProperty == ImportMessages.DateLastPrintedProperty())
                            {
                                if (properties.SummaryProperties.DateLastPrinted != null)
                                {
                                    fileDate = (DateTime) properties.SummaryProperties.DateLastPrinted;
                                }
                                else
                                {
                                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                                    builder.Append(ImportMessages.DateNotSetMessage());
                                }
                            }
                            else if (dateProperty != null && dateProperty == ImportMessages.DateLastSavedProperty())
                            {
                                if (properties.SummaryProperties.DateLastSaved != null)
                                {
                                    fileDate = (DateTime) properties.SummaryProperties.DateLastSaved;
                                }
                                else
                                {
                                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                                    builder.Append(ImportMessages.DateNotSetMessage());
                                }
                            }
                            else
                            {
                                // A name that matches no known date, including null, gives
                                // MinValue with no error text.
                                fileDate = DateTime.MinValue;
                            }
                        }
                        else
                        {
                            // Properties that cannot be opened or read give MinValue and a message
                            // naming the requested date property.
                            builder.Append(ImportMessages.PropertyUnreadablePrefix() + dateProperty + ImportMessages.PropertyUnreadableInfix() + filePath);
                        }
                    }
                }
                catch (Exception exception)
                {
                    builder.Append(ImportMessages.FileErrorPrefix() + filePath + ImportMessages.FileErrorSuffix());
                    builder.Append(exception.Message);
                    // The catch only logs and records the message. fileDate keeps whatever was
                    // assigned before the exception.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ReadDocumentPropertyLogEntry(), builder.ToString());
                }
            }
            finally
            {
                this.CloseDocumentProperties(properties);
            }
            if (builder.Length == 0)
            {
                return string.Empty;
            }
            return builder.ToString();
        }

        /// <summary>
        /// Looks up userName as a login name on the item's site with no mapping applied. The same
        /// call in ResolveMappedUser is tested against the not-found and lookup-error ids.
        /// </summary>
        private string ResolveUserId(FileIdentity identity, string userName, ref string errorMessage)
        {
            return identity.GetSiteService().GetUserId(userName, UserIDQueryType.LoginName, ref errorMessage);
        }

        /// <summary>
        /// Turns a source account name into a remote user id. It tries the user mappings first,
        /// then the domain mappings when no usable id came back, and defaults to the not-found id
        /// when nothing matches. message describes the outcome and is empty when no mapping
        /// matched.
        /// </summary>
        private string ResolveMappedUser(FileIdentity identity, out string message, string sourceUser, string fieldName, ref string errorMessage)
        {
            string userId = ImportMessages.UserNotFoundId();
            // Lookups write their errors into this local copy, seeded from errorMessage.
            string lookupError = errorMessage;
            message = string.Empty;
            // With no user mappings or an empty sourceUser, this step is skipped and userId stays
            // the not-found id, so the domain step below can still run.
            if ((this.userMappings != null) && (this.userMappings.Count > 0) && !string.IsNullOrEmpty(sourceUser))
            {
                foreach (MappingUsers current in this.userMappings)
                {
                    // Only the first user mapping whose Source equals sourceUser, ignoring case,
                    // is used. Each outcome breaks the loop, so later entries with the same Source
                    // are never looked up.
                    if (string.Equals(current.Source, sourceUser, StringComparison.InvariantCultureIgnoreCase))
                    {
                        userId = identity.GetSiteService().GetUserId(current.Destination, UserIDQueryType.LoginName, ref lookupError);
                        if (userId == ImportMessages.UserNotFoundId())
                        {
                            message = ImportMessages.MappedUserNotFoundPrefix() + current.Destination + ImportMessages.MessageClosing();
                            break;
                        }
                        if (userId == ImportMessages.UserLookupErrorId())
                        {
                            message = ImportMessages.MappedUserLookupErrorPrefix() + current.Destination + ImportMessages.MessageClosing();
                            break;
                        }
                        // A successful lookup names the field and the user-mapping label from the
                        // permission settings.
                        message = ImportMessages.MappedUserAppliedPrefix() + fieldName + ImportMessages.MappedUserAppliedInfix() + this.importSettings.Permissions.UserMappingLabel + ImportMessages.MappedUserAppliedSuffix();
                        break;
                    }
                }
            }
            // The domain step runs when the user step matched nothing or its lookup failed. A
            // not-found message from the user step stays unless a domain mapping matches and
            // overwrites it.
            if ((userId == ImportMessages.UserNotFoundId()) || (userId == ImportMessages.UserLookupErrorId()))
            {
                if ((this.domainMappings != null) && (this.domainMappings.Count > 0) && !string.IsNullOrEmpty(sourceUser))
                {
                    string mappedUser = string.Empty;
                    string domainName = this.accountHelper.GetDomainName(sourceUser);
                    string userName = this.accountHelper.GetUserName(sourceUser);
                    foreach (MappingDomains domains in this.domainMappings)
                    {
                        // Source holds a comma-separated list of domains. Each entry is trimmed
                        // and compared, ignoring case, with the domain part that accountHelper
                        // extracts. For example, Source "CORP, LEGACY" matches a user whose domain
                        // part is "legacy" on the second entry.
                        string[] strArray = domains.Source.Split(new char[] { ',' });
                        foreach (string str3 in strArray)
                        {
                            if (string.Equals(str3.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // A Destination containing a dot is placed after the user name
                                // with UpnSeparator. Any other Destination is placed before it
                                // with DomainSeparator. For example, user "jdoe" with destination
                                // "example.com" gives jdoe, UpnSeparator, then example.com.
                                if (domains.Destination.Contains<char>('.'))
                                {
                                    mappedUser = userName + ImportMessages.UpnSeparator() + domains.Destination;
                                }
                                else
                                {
                                    mappedUser = domains.Destination + ImportMessages.DomainSeparator() + userName;
                                }
                                userId = identity.GetSiteService().GetUserId(mappedUser, UserIDQueryType.LoginName, ref lookupError);
                                if (userId == ImportMessages.UserNotFoundId())
                                {
                                    message = ImportMessages.MappedDomainUserNotFoundPrefix() + mappedUser + ImportMessages.MessageClosing();
                                    // These breaks leave only the inner loop over the split
                                    // Source. The outer loop continues, so a later domain mapping
                                    // that also matches triggers another lookup and replaces both
                                    // userId and message.
                                    break;
                                }
                                if (userId == ImportMessages.UserLookupErrorId())
                                {
                                    message = ImportMessages.MappedDomainUserLookupErrorPrefix() + mappedUser + ImportMessages.MessageClosing();
                                    break;
                                }
                                message = ImportMessages.MappedUserAppliedPrefix() + fieldName + ImportMessages.MappedUserAppliedInfix() + this.importSettings.Permissions.DomainMappingLabel + ImportMessages.MappedUserAppliedSuffix();
                                break;
                            }
                        }
                    }
                }
            }
            return userId;
        }

        /// <summary>
        /// Returns a status text about dates that could not be applied as system values. The text
        /// is produced only when date import is on for this kind of item and the metadata service
        /// is absent or updates neither system users nor system dates. Otherwise the result is
        /// empty.
        /// </summary>
        private string BuildDateStatusText(bool isFile, bool isUpdate)
        {
            string str = string.Empty;
            bool fileItem = false;
            bool updated = false;
            try
            {
                fileItem = isFile;
                updated = isUpdate;
                if (this.importOptions != null)
                {
                    if (fileItem)
                    {
                        // Example: a file with ImportFileCreatedDate on, no metadata service,
                        // isUpdate true and detailedStatus false gives DateStatusPrimaryText plus
                        // FileDateStatusSummarySuffix.
                        if ((this.importOptions.MetadataSettings.ImportFileCreatedDate || this.importOptions.MetadataSettings.ImportFileModifiedDate) && ((this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates)))
                        {
                            if (updated)
                            {
                                str = ImportMessages.DateStatusPrimaryText();
                            }
                            else
                            {
                                str = ImportMessages.DateStatusSecondaryText();
                            }
                            if (this.detailedStatus)
                            {
                                str = str + ImportMessages.StatusDetailedSuffix();
                            }
                            else
                            {
                                // Files use FileDateStatusSummarySuffix, while folders below use
                                // StatusSummarySuffix.
                                str = str + ImportMessages.FileDateStatusSummarySuffix();
                            }
                        }
                    }
                    else if (this.importOptions.MetadataSettings.ImportFolderCreatedDate || this.importOptions.MetadataSettings.ImportFolderModifiedDate)
                    {
                        if ((this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates))
                        {
                            if (updated)
                            {
                                str = ImportMessages.DateStatusPrimaryText();
                            }
                            else
                            {
                                str = ImportMessages.DateStatusSecondaryText();
                            }
                            if (this.detailedStatus)
                            {
                                str = str + ImportMessages.StatusDetailedSuffix();
                            }
                            else
                            {
                                str = str + ImportMessages.StatusSummarySuffix();
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // On an exception, the suffix is appended to whatever str already held, which may
                // still be empty.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.BuildDateStatusLogEntry(), exception.Message);
                if (this.detailedStatus)
                {
                    str = str + ImportMessages.StatusDetailedSuffix();
                }
                else
                {
                    str = str + ImportMessages.StatusSummarySuffix();
                }
            }
            return str;
        }

        /// <summary>
        /// Same shape as BuildDateStatusText, but driven by the created-by and modified-by
        /// settings. It uses StatusSummarySuffix for both files and folders.
        /// </summary>
        private string BuildByStatusText(bool isFile, bool isUpdate)
        {
            string str = string.Empty;
            bool fileItem = false;
            bool updated = false;
            try
            {
                fileItem = isFile;
                updated = isUpdate;
                if (this.importOptions != null)
                {
                    if (fileItem)
                    {
                        // A metadata service that updates either system users or system dates
                        // suppresses the text, so the result is empty.
                        if ((this.importOptions.MetadataSettings.ImportFileCreatedBy || this.importOptions.MetadataSettings.ImportFileModifiedBy) && ((this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates)))
                        {
                            if (updated)
                            {
                                str = ImportMessages.ByStatusPrimaryText();
                            }
                            else
                            {
                                str = ImportMessages.ByStatusSecondaryText();
                            }
                            if (this.detailedStatus)
                            {
                                str = str + ImportMessages.StatusDetailedSuffix();
                            }
                            else
                            {
                                str = str + ImportMessages.StatusSummarySuffix();
                            }
                        }
                    }
                    else if (this.importOptions.MetadataSettings.ImportFolderCreatedBy || this.importOptions.MetadataSettings.ImportFolderModifiedBy)
                    {
                        if ((this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates))
                        {
                            if (updated)
                            {
                                str = ImportMessages.ByStatusPrimaryText();
                            }
                            else
                            {
                                str = ImportMessages.ByStatusSecondaryText();
                            }
                            if (this.detailedStatus)
                            {
                                str = str + ImportMessages.StatusDetailedSuffix();
                            }
                            else
                            {
                                str = str + ImportMessages.StatusSummarySuffix();
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // As in BuildDateStatusText, a failure returns the current text plus the suffix
                // that fits detailedStatus.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.BuildByStatusLogEntry(), exception.Message);
                if (this.detailedStatus)
                {
                    str = str + ImportMessages.StatusDetailedSuffix();
                }
                else
                {
                    str = str + ImportMessages.StatusSummarySuffix();
                }
            }
            return str;
        }

        /// <summary>
        /// Returns a text describing the approval state of the item. It is empty when importOptions
        /// is null or the approval column is set to DoNotModifyThisColumn. It is also empty when
        /// the item requires approval and the metadata service updates system users or system
        /// dates.
        /// </summary>
        private string BuildApprovalStatusText(bool isFile, FileIdentity identity)
        {
            string str = string.Empty;
            bool fileItem = false;
            FileIdentity itemIdentity = null;
            try
            {
                itemIdentity = identity;
                fileItem = isFile;
                if (fileItem)
                {
                    // The importOptions checks come first. With importOptions null, a null
                    // identity is never touched and the result is empty. Otherwise a null identity
                    // throws in RequiresApproval and yields the error text.
                    if ((this.importOptions != null) && (this.importOptions.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotModifyThisColumn) && (!itemIdentity.RequiresApproval() || (this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates)))
                    {
                        // Example: approval not required and detailedStatus true gives
                        // ApprovalNotRequiredDetailedText, whatever the metadata service reports.
                        if (itemIdentity.RequiresApproval())
                        {
                            if (this.detailedStatus)
                            {
                                str = ImportMessages.ApprovalRequiredDetailedText();
                            }
                            else
                            {
                                str = ImportMessages.ApprovalRequiredSummaryText();
                            }
                        }
                        else if (this.detailedStatus)
                        {
                            str = ImportMessages.ApprovalNotRequiredDetailedText();
                        }
                        else
                        {
                            str = ImportMessages.ApprovalNotRequiredSummaryText();
                        }
                    }
                }
                else if ((this.importOptions != null) && (this.importOptions.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.DoNotModifyThisColumn))
                {
                    // Folders pass the same test as files, using FolderContentApprovalStatus.
                    if (!itemIdentity.RequiresApproval() || (this.metadataService == null) || (!this.metadataService.UpdatesSystemUsers && !this.metadataService.UpdatesSystemDates))
                    {
                        if (itemIdentity.RequiresApproval())
                        {
                            if (this.detailedStatus)
                            {
                                str = ImportMessages.ApprovalRequiredDetailedText();
                            }
                            else
                            {
                                str = ImportMessages.ApprovalRequiredSummaryText();
                            }
                        }
                        else if (this.detailedStatus)
                        {
                            str = ImportMessages.ApprovalNotRequiredDetailedText();
                        }
                        else
                        {
                            str = ImportMessages.ApprovalNotRequiredSummaryText();
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.BuildApprovalStatusLogEntry(), exception.Message);
                // Unlike the two builders above, a failure replaces the text entirely with an
                // approval-error text.
                if (this.detailedStatus)
                {
                    str = ImportMessages.ApprovalStatusErrorDetailedText();
                }
                else
                {
                    str = ImportMessages.ApprovalStatusErrorSummaryText();
                }
            }
            return str;
        }

        /// <summary>
        /// Acts only when ntfsMappingOption is AssignFromMapping. It builds a list of
        /// source-to-destination accounts from share permissions or from the NTFS access rules of
        /// sourcePath, then hands it to ApplySharePermissions or ApplyItemPermissions. It returns
        /// the error text those calls leave in errorMessage, or an empty string.
        /// </summary>
        private string ApplyNtfsPermissions(CallbackContracts.DocumentItem item, string sourcePath)
        {
            string errorMessage = string.Empty;
            try
            {
                if (this.ntfsMappingOption == NTFSMappingOptions.AssignFromMapping)
                {
                    bool flag = false;
                    string serverName = string.Empty;
                    List<MappingUsers> list = null;
                    List<MappingUsers> list2 = null;
                    List<MappingDomains> list3 = null;
                    ContentItem folderItem = null;
                    ContentFile fileItem = null;
                    list = new List<MappingUsers>();
                    list3 = new List<MappingDomains>();
                    list2 = new List<MappingUsers>();
                    // accountSids is replaced on each mapping call and filled only by the
                    // access-rule branch, so it stays empty after a share-permission run.
                    this.accountSids = new Dictionary<string, string>();
                    // Exact runtime types are compared. Only an item of type ContentItem counts as
                    // a folder. Any other type takes the file path, with fileItem set only when
                    // the type is exactly ContentFile.
                    if (typeof(ContentFile).Equals(item.GetType()))
                    {
                        fileItem = item as ContentFile;
                    }
                    else if (typeof(ContentItem).Equals(item.GetType()))
                    {
                        folderItem = item as ContentItem;
                        flag = true;
                    }
                    // Empty lists stand in for missing mappings, so the loops below need no null
                    // checks.
                    if ((this.userMappings != null) && (this.userMappings.Count > 0))
                    {
                        list = this.userMappings;
                    }
                    if ((this.domainMappings != null) && (this.domainMappings.Count > 0))
                    {
                        list3 = this.domainMappings;
                    }
                    serverName = this.accountHelper.GetServerName(sourcePath);
                    string shareName = string.Empty;
                    string encryptedCredential = string.Empty;
                    string shareError = string.Empty;
                    NetworkCredential credential = null;
                    Dictionary<string, string> dictionary = null;
                    encryptedCredential = this.importSettings.Permissions.ShareCredentials;
                    // When the stored credential cannot be decrypted, credential stays null and is
                    // passed as null to the share calls.
                    if (CredentialDecryptor.CanDecrypt(encryptedCredential))
                    {
                        credential = CredentialDecryptor.Decrypt(encryptedCredential);
                    }
                    // Share permissions are used only for folders with AssignShare whose share
                    // name resolves. Any other case, including an unresolved share name, takes the
                    // access-rule branch below.
                    if (flag && (this.importSettings.Permissions.SharePermissions == SharePermissionsOptions.AssignShare) && this.accountHelper.TryGetShareName(sourcePath, serverName, credential, out shareName))
                    {
                        dictionary = this.accountHelper.GetSharePermissions(serverName, shareName, credential, out shareError);
                        // A failed share-permission read is only logged. Nothing is applied and
                        // there is no fallback to access rules.
                        if (string.IsNullOrEmpty(shareError))
                        {
                            // Each account named in the share permissions starts mapped to itself.
                            // An exception is caught per entry, so one bad entry is dropped
                            // without stopping the rest.
                            foreach (KeyValuePair<string, string> pair in dictionary)
                            {
                                try
                                {
                                    bool flag2 = false;
                                    bool flag3 = false;
                                    MappingUsers mappedUser = null;
                                    mappedUser = new MappingUsers();
                                    mappedUser.Source = pair.Key.Trim();
                                    mappedUser.Destination = pair.Key.Trim();
                                    foreach (MappingUsers users in list)
                                    {
                                        if (string.Equals(users.Source, pair.Key.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            mappedUser.Destination = users.Destination;
                                            flag2 = true;
                                            break;
                                        }
                                    }
                                    if (!flag2)
                                    {
                                        string str14 = this.accountHelper.GetDomainName(mappedUser.Source);
                                        string str15 = this.accountHelper.GetUserName(mappedUser.Source);
                                        foreach (MappingDomains domains in list3)
                                        {
                                            // Only the inner loop breaks. Because str14 now holds
                                            // the destination, later domain mappings are compared
                                            // against that destination and may replace it again.
                                            string[] strArray = domains.Source.Split(new char[] { ',' });
                                            foreach (string str16 in strArray)
                                            {
                                                if (string.Equals(str16.Trim(), str14.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    str14 = domains.Destination;
                                                    flag3 = true;
                                                    break;
                                                }
                                            }
                                        }
                                        // A dotted domain is joined after the user name with
                                        // UpnSeparator and any other domain before it with
                                        // DomainSeparator. When no domain matched, Destination
                                        // keeps the source account name.
                                        if (flag3 && !string.IsNullOrEmpty(str14))
                                        {
                                            if (str14.Contains<char>('.'))
                                            {
                                                str15 = str15 + ImportMessages.UpnSeparator() + str14;
                                            }
                                            else
                                            {
                                                str15 = str14 + ImportMessages.DomainSeparator() + str15;
                                            }
                                            mappedUser.Destination = str15;
                                        }
                                    }
                                    list2.Add(mappedUser);
                                }
                                catch (Exception exception)
                                {
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ApplyNtfsPermissionsLogEntry(), new object[] { ImportMessages.ShareUserMappingLogContext(), exception.Message });
                                }
                            }
                            // The raw share permission dictionary is passed along with the mapped
                            // accounts.
                            this.ApplySharePermissions(folderItem, sourcePath, list2, dictionary, ref errorMessage);
                        }
                        else
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ApplyNtfsPermissionsLogEntry(), new object[] { ImportMessages.SharePermissionsReadFailed(), shareError });
                        }
                    }
                    else
                    {
                        // Each access rule's identity is cast to SecurityIdentifier and resolved
                        // to an account name against the server of sourcePath. A failure in any
                        // one rule is logged with that rule and skips only that rule.
                        foreach (FileSystemAccessRule current in this.accountHelper.GetAccessRules(sourcePath))
                        {
                            try
                            {
                                bool flag4 = false;
                                bool flag5 = false;
                                string str17 = string.Empty;
                                string str19 = string.Empty;
                                string str18 = string.Empty;
                                string str21 = string.Empty;
                                string str24 = string.Empty;
                                MappingUsers mappedUser = null;
                                mappedUser = new MappingUsers();
                                str18 = this.accountHelper.ResolveAccountName(serverName, (SecurityIdentifier) current.IdentityReference);
                                mappedUser.Source = str18;
                                mappedUser.Destination = str18;
                                if (str18 != null)
                                {
                                    str17 = str18.ToLower(CultureInfo.CurrentCulture);
                                    if (str18.Contains<char>('\\'))
                                    {
                                        // The substring starts at the backslash and keeps it. For
                                        // example, "DOM\jdoe" gives "\jdoe", which is the value
                                        // passed to the UPN and SAM name lookups.
                                        str19 = str18.Substring(str18.IndexOf('\\'));
                                    }
                                }
                                str21 = this.accountHelper.GetUserPrincipalName(str19);
                                str24 = this.accountHelper.GetSamAccountName(str19);
                                // The SID string is stored under the lowercased account name, the
                                // UPN and the SAM name. The ContainsKey guards stop a duplicate
                                // key from throwing when several rules name the same account.
                                if (!this.accountSids.ContainsKey(str17))
                                {
                                    this.accountSids.Add(str17, current.IdentityReference.Value.ToString());
                                }
                                if (!string.IsNullOrEmpty(str21) && !this.accountSids.ContainsKey(str21))
                                {
                                    this.accountSids.Add(str21, current.IdentityReference.Value.ToString());
                                }
                                if (!string.IsNullOrEmpty(str24) && !this.accountSids.ContainsKey(str24))
                                {
                                    this.accountSids.Add(str24, current.IdentityReference.Value.ToString());
                                }
                                // User mappings are matched against the resolved account name,
                                // ignoring case, and the first match wins. Without a match, the
                                // same domain rewrite as in the share branch applies.
                                foreach (MappingUsers users2 in list)
                                {
                                    if (string.Equals(users2.Source, str18, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedUser.Destination = users2.Destination;
                                        flag4 = true;
                                        break;
                                    }
                                }
                                if (!flag4)
                                {
                                    string str25 = this.accountHelper.GetDomainName(mappedUser.Source);
                                    string str26 = this.accountHelper.GetUserName(mappedUser.Source);
                                    foreach (MappingDomains domainMapping in list3)
                                    {
                                        string[] strArray2 = domainMapping.Source.Split(new char[] { ',' });
                                        foreach (string str27 in strArray2)
                                        {
                                            if (string.Equals(str27.Trim(), str25.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                str25 = domainMapping.Destination;
                                                flag5 = true;
                                                break;
                                            }
                                        }
                                    }
                                    if (flag5 && !string.IsNullOrEmpty(str25))
                                    {
                                        if (str25.Contains<char>('.'))
                                        {
                                            str26 = str26 + ImportMessages.UpnSeparator() + str25;
                                        }
                                        else
                                        {
                                            str26 = str25 + ImportMessages.DomainSeparator() + str26;
                                        }
                                        mappedUser.Destination = str26;
                                    }
                                }
                                // One entry is added per rule, so an account named in several
                                // rules appears several times in the list.
                                list2.Add(mappedUser);
                            }
                            catch (Exception exception2)
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ApplyNtfsPermissionsLogEntry(), new object[] { current.ToString(), exception2.Message });
                            }
                        }
                        // Folders always get permissions when forceFolderPermissions is set, and
                        // otherwise only when NtfsPermissionMode is not 0. The same mode test
                        // applies to a file that already existed and is receiving a new version.
                        // Any other file always gets permissions.
                        if (flag)
                        {
                            if (!this.forceFolderPermissions)
                            {
                                if (this.importSettings.Permissions.NtfsPermissionMode != 0)
                                {
                                    this.ApplyItemPermissions(folderItem, sourcePath, list2, ref errorMessage);
                                }
                            }
                            else
                            {
                                this.ApplyItemPermissions(folderItem, sourcePath, list2, ref errorMessage);
                            }
                        }
                        else if (this.fileExists && (this.existingFileSetting == BufferingSettings.ExistingFileSettingsOptions.CreateNewVersion))
                        {
                            if (this.importSettings.Permissions.NtfsPermissionMode != 0)
                            {
                                this.ApplyItemPermissions(fileItem, sourcePath, list2, ref errorMessage);
                            }
                        }
                        else
                        {
                            this.ApplyItemPermissions(fileItem, sourcePath, list2, ref errorMessage);
                        }
                    }
                }
            }
            catch (Exception exception3)
            {
                // Any exception outside the per-entry handlers is logged, and the method returns
                // whatever errorMessage held by then.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ErrorLogSource(), ImportMessages.ApplyNtfsPermissionsLogEntry(), exception3.Message);
            }
            return errorMessage;
        }
    }
}
