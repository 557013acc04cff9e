/*
 * Reads owner, author and date metadata for files and folders, builds the column fragments for
 * dates, authors and approval status, creates a target document inside a mapped folder, and turns
 * file-system access rules into permission assignments on the target. The metadata readers do not
 * throw: they return error text, where an empty string means success, and pass the value back
 * through a ref parameter. The OLE readers share the OleDocumentOpened field, and the permission
 * code shares AccountSidMap, CurrentPermissionsMapping and PermissionErrors with the rest of the
 * class. ApplyUserPermissions is called only from ApplyPermissionsMapping, which first resets
 * AccountSidMap and then fills it with the account-to-SID pairs that ApplyUserPermissions looks
 * up. The MetaDataFileErr flag switches both the column builders and the permission code into a
 * second mode.
 */
using System;
using System.IO;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Collections.Generic;
using System.Security.Principal;
using System.Security.AccessControl;
using DSOFile;
using System.Net;
using BdcFields;
using Evaluation;
using Logging;
using Resources;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Get Office Document Property Value
        /// </summary>
        private string ReadOfficeDocumentProperty(string PathName, string PropertyName, ref string PropertyValue)
        {
            // Starts as null so the finally block can hand CloseDocumentProperties whatever was
            // opened, including on the owner path, where nothing is ever opened.
            _OleDocumentProperties objOLEDoc = null;

            // Collects every error message for this call. The method returns this text, and an
            // empty builder means the read succeeded.
            StringBuilder sb = new StringBuilder();

            string errorString = "";

            string methodName = ResourceStrings.MethodGetMetadata();

            try
            {
                // The ref value is cleared first, so a failure or an unknown property name leaves
                // the caller an empty string rather than an older value.
                PropertyValue = "";

                // The owner comes from the file's security descriptor rather than from document
                // properties, so this branch never opens the OLE document.
                if (PropertyName == ResourceStrings.DocOwner())
                {
                    errorString = GetFileOwner(PathName, ref PropertyValue);
                    if (!String.IsNullOrEmpty(errorString))
                    {
                        sb.Append(errorString);
                    }
                }
                else
                {
                    PropertyValue = "";
                    // Opening takes two steps. TryOpenOleFile is tried first, and if it fails,
                    // whatever it left in objOLEDoc is released before TryOpenOleDocument tries
                    // again through the same ref. OleDocumentOpened is a shared field, so it keeps
                    // the outcome of the most recent open for any later reader.
                    if (!TryOpenOleFile(PathName, methodName, ref objOLEDoc))
                    {
                        CloseDocumentProperties(objOLEDoc, string.Format(ResourceStrings.ReleasedOleDocDetails(), methodName, PathName));
                        OleDocumentOpened = TryOpenOleDocument(PathName, methodName, ref objOLEDoc);
                    }
                    else
                    {
                        OleDocumentOpened = true;
                    }

                    if (PropertyName == ResourceStrings.DocAuthor())
                    {
                        // The Author branch is gated only by HasReadableSummaryProperties. The two
                        // branches below also require OleDocumentOpened.
                        PropertyValue = (HasReadableSummaryProperties(objOLEDoc) == true) ? objOLEDoc.SummaryProperties.Author : string.Empty;
                    }
                    else if (PropertyName == ResourceStrings.DocLastAuthor())
                    {
                        PropertyValue = ((OleDocumentOpened == true) && (HasReadableSummaryProperties(objOLEDoc) == true)) ? objOLEDoc.SummaryProperties.LastSavedBy : string.Empty;
                    }
                    else if (PropertyName == ResourceStrings.DocManager())
                    {
                        PropertyValue = ((OleDocumentOpened == true) && (HasReadableSummaryProperties(objOLEDoc) == true)) ? objOLEDoc.SummaryProperties.Manager : string.Empty;
                    }
                    else
                    {
                        PropertyValue = "";
                    }


                    // Author is left out of this error. If the open fails, Author yields an empty
                    // value and no message, while every other name adds the "could not be read"
                    // text. Example: for DocLastAuthor with both opens failing, PropertyValue is
                    // "" and the method returns WindowsProperty + name + CouldNotBeRead.
                    if ((!string.Equals(PropertyName, ResourceStrings.DocAuthor(), StringComparison.InvariantCultureIgnoreCase)) && (OleDocumentOpened == false))
                    {
                        sb.Append(ResourceStrings.WindowsProperty() + PropertyName + ResourceStrings.CouldNotBeRead());


                    }
                }


            }
            catch (Exception ex)
            {
                // Builds the exception text from the prefix, the path, the suffix and then the
                // exception message, after any text already collected. The same text is logged and
                // also returned.
                sb.Append(ResourceStrings.CouldNotReadMetadataFromObject() + PathName + ResourceStrings.CouldNotReadMetadataFromObjectEnd());

                sb.Append(ex.Message);

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodGetMetadata(), sb.ToString());

            }

            finally
            {
                // Runs on both the normal and the exception path, so the document is released
                // after every read that tried to open it.
                CloseDocumentProperties(objOLEDoc, string.Format(ResourceStrings.ReleasedOleDocDetails(), methodName, PathName));
            }

            // Callers treat an empty result as success and any other text as an error description.
            if (sb.Length == 0)
                return string.Empty;
            else
                return sb.ToString();


        }

        // Using method to get owner 
        private string GetFileOwner(string name, ref string owner)
        {
            FileInfo objFile = null;
            FileSystemSecurity objFSSecurity = null;
            IdentityReference identity = null;
            // An empty ownerError means no exception has happened so far. The checks after the try
            // block turn it into the final result.
            string ownerError = string.Empty;

            try
            {

                // Cleared before the existence check, so a missing file leaves owner empty, and
                // the method then reports that no owner was found.
                owner = string.Empty;
                objFile = new FileInfo(name);

                //Check whether file exists or not
                if (objFile.Exists == true)
                {
                    // Only the Owner section of the security descriptor is requested. GetOwner
                    // with NTAccount translates the SID into a DOMAIN\name account, and a SID that
                    // cannot be translated throws, which the catch below records.
                    objFSSecurity = objFile.GetAccessControl(AccessControlSections.Owner);

                    identity = objFSSecurity.GetOwner(typeof(NTAccount));

                    // assigning owner value
                    owner = identity.Value;
                }

            }

            catch (Exception ex)
            {
                // The exception message is kept for the result, and the path and message are also
                // logged under the metadata category.
                ownerError = ex.Message;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.MetadataLogCategory(), ResourceStrings.ErrorRetrievingFileOwner(), name, ex.Message);
            }

            finally
            {
                objFile = null;
                objFSSecurity = null;
                identity = null;
            }

            // There are three outcomes. An exception gives its message wrapped in
            // CantGetOwnerFormat. No exception but an empty owner, for example when the path does
            // not exist, gives CantGetOwnerNoOwner. A resolved owner gives an empty string.
            if (!string.IsNullOrEmpty(ownerError))
            {
                ownerError = string.Format(ResourceStrings.CantGetOwnerFormat(), ownerError);
            }
            else if (string.IsNullOrEmpty(owner))
            {
                ownerError = ResourceStrings.CantGetOwnerNoOwner();
            }


            return ownerError;
        }

        /// <summary>
        /// Works like GetFileOwner but through DirectoryInfo, using folder-specific log and error
        /// resources. It has the same three results: formatted exception text, a no-owner message
        /// for a missing folder or empty owner, or an empty string with the owner in the ref value.
        /// </summary>
        private string GetDirectoryOwner(string name, ref string owner)
        {
            DirectoryInfo objFile = null;
            FileSystemSecurity objFSSecurity = null;
            IdentityReference identity = null;
            string ownerError = string.Empty;

            try
            {

                owner = "";
                objFile = new DirectoryInfo(name);

                //Check whether directory exists or not
                if (objFile.Exists == true)
                {
                    objFSSecurity = objFile.GetAccessControl(AccessControlSections.Owner);

                    identity = objFSSecurity.GetOwner(typeof(NTAccount));

                    // assigning owner value
                    owner = identity.Value;
                }

            }

            catch (Exception ex)
            {
                ownerError = ex.Message;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.MetadataLogCategory(), ResourceStrings.ErrorRetrievingFolderOwner(), name, ex.Message);
            }

            finally
            {
                objFile = null;
                objFSSecurity = null;
                identity = null;
            }

            if (!string.IsNullOrEmpty(ownerError))
            {
                // Exception text takes precedence over the no-owner message, because an exception
                // can leave owner empty as well.
                ownerError = string.Format(ResourceStrings.CantGetFolderOwnerFormat(), ownerError);
            }
            else if (string.IsNullOrEmpty(owner))
            {
                ownerError = ResourceStrings.CantGetFolderOwnerNoOwner();
            }


            return ownerError;
        }

        /// <summary>
        /// Get Office Document Built-in Property
        /// </summary>
        private string GetFileDate(string PathName, string PropertyName, ref DateTime PropertyValue)
        {
            // As in ReadOfficeDocumentProperty, this starts as null so the finally block can
            // release only what was actually opened.
            _OleDocumentProperties objOLEDoc = null;
            StringBuilder sb = new StringBuilder();
            string methodName = ResourceStrings.MethodGetDateMetadata();
            try
            {

                // File created and modified dates come from the file system through
                // File.GetCreationTime and File.GetLastWriteTime, which give local time. These
                // names never open the OLE document.
                if (PropertyName == ResourceStrings.DateFileCreated())
                {
                    PropertyValue = File.GetCreationTime(PathName);
                }
                else if (PropertyName == ResourceStrings.DateFileModified())
                {
                    PropertyValue = File.GetLastWriteTime(PathName);
                }
                else
                {
                    // DateTime.MinValue means "no date" for the document-property names. It stays
                    // in place when the document cannot be read, when a date is missing, or when
                    // the name is not recognised.
                    PropertyValue = DateTime.MinValue;

                    // This is the same two-step open, with release in between, as in
                    // ReadOfficeDocumentProperty, and it also updates the shared OleDocumentOpened
                    // field.
                    if (!TryOpenOleFile(PathName, methodName, ref objOLEDoc))
                    {
                        CloseDocumentProperties(objOLEDoc, string.Format(ResourceStrings.ReleasedOleDocDetails(), methodName, PathName));
                        OleDocumentOpened = TryOpenOleDocument(PathName, methodName, ref objOLEDoc);
                    }
                    else
                    {
                        OleDocumentOpened = true;
                    }


                    // Every document date requires both a successful open and readable summary
                    // properties. Otherwise the "could not be read" text is added at the else
                    // branch below.
                    if ((OleDocumentOpened == true) && (HasReadableSummaryProperties(objOLEDoc) == true))
                    {
                        if (PropertyName == ResourceStrings.DocCreateTime())
                        {
                            // A null date means the document holds no value for it. PropertyValue
                            // then stays MinValue and two error messages are appended. A non-null
                            // value is unboxed into the ref DateTime.
                            if (objOLEDoc.SummaryProperties.DateCreated != null)
                            {
                                PropertyValue = (DateTime)objOLEDoc.SummaryProperties.DateCreated;
                            }
                            else
                            {
                                sb.Append(ResourceStrings.CouldNotReadMetadataFromObject() + PathName + ResourceStrings.CouldNotReadMetadataFromObjectEnd());
                                sb.Append(ResourceStrings.DateCannotBeRead());
                            }
                        }
                        else if (PropertyName == ResourceStrings.DocLastPrinted())
                        {

                            if (objOLEDoc.SummaryProperties.DateLastPrinted != null)
                            {
                                PropertyValue = (DateTime)objOLEDoc.SummaryProperties.DateLastPrinted;
                            }
                            else
                            {
                                sb.Append(ResourceStrings.CouldNotReadMetadataFromObject() + PathName + ResourceStrings.CouldNotReadMetadataFromObjectEnd());
                                sb.Append(ResourceStrings.DateCannotBeRead());
                            }
                        }
                        else if (PropertyName == ResourceStrings.DocLastSaveTime())
                        {
                            if (objOLEDoc.SummaryProperties.DateLastSaved != null)
                            {

                                PropertyValue = (DateTime)objOLEDoc.SummaryProperties.DateLastSaved;
                            }
                            else
                            {
                                sb.Append(ResourceStrings.CouldNotReadMetadataFromObject() + PathName + ResourceStrings.CouldNotReadMetadataFromObjectEnd());
                                sb.Append(ResourceStrings.DateCannotBeRead());
                            }
                        }
                        else
                        {
                            // An unrecognised property name with an opened document produces
                            // MinValue and no error text. The same name with a failed open
                            // produces the "could not be read" message instead.
                            PropertyValue = DateTime.MinValue;
                        }
                    }
                    else
                    {
                        sb.Append(ResourceStrings.WindowsProperty() + PropertyName + ResourceStrings.CouldNotBeRead());
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception text is appended after any date message already collected, so one
                // call can return both.
                sb.Append(ResourceStrings.CouldNotReadMetadataFromObject() + PathName + ResourceStrings.CouldNotReadMetadataFromObjectEnd());

                sb.Append(ex.Message);
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodGetMetadata(), sb.ToString());
            }
            finally
            {
                // Releases the document whether the read succeeded, failed or threw. For the
                // file-system dates objOLEDoc is still null here.
                CloseDocumentProperties(objOLEDoc, string.Format(ResourceStrings.ReleasedOleDocDetails(), methodName, PathName));
            }

            if (sb.Length == 0)
                return string.Empty;
            else
                return sb.ToString();

        }

        /// <summary>
        /// Builds the created/modified date column fragment for a file or a folder from that item
        /// type's import settings. Example: with both dates enabled and MetaDataFileErr false, the
        /// result is ColumnCreated + ColumnCommaModified + ColumnPlaceholders. With only the
        /// modified date enabled, it is ColumnModified + ColumnPlaceholders. With DocProvInfo null
        /// or neither date enabled, it is "".
        /// </summary>
        private string BuildDatesMetadata(bool isFile)
        {
            string Columns = "";
            if (DocProvInfo != null)
            {
                if (isFile == true)
                {
                    if ((DocProvInfo.MetadataSettings.ImportFileCreatedDate == true) || (DocProvInfo.MetadataSettings.ImportFileModifiedDate == true))
                    {
                        // If IManMapp reports that it maps either the created or the modified
                        // value, nothing is emitted, not even the column for the other value.
                        if ((IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                        {
                            if ((DocProvInfo.MetadataSettings.ImportFileCreatedDate == true))
                                Columns = ResourceStrings.ColumnCreated();
                            // The comma variant is used only when Columns already holds the
                            // created column. The modified column's text therefore depends on
                            // whether it comes first.
                            if (DocProvInfo.MetadataSettings.ImportFileModifiedDate == true)
                                Columns = Columns + ((Columns == "") ? ResourceStrings.ColumnModified() : ResourceStrings.ColumnCommaModified());

                            // MetaDataFileErr picks the suffix, ValuePlaceholders or
                            // ColumnPlaceholders. The same flag switches the suffix in every Build
                            // method in this file.
                            if (MetaDataFileErr)
                                Columns = Columns + ResourceStrings.ValuePlaceholders();
                            else
                                Columns = Columns + ResourceStrings.ColumnPlaceholders();
                        }
                    }
                }
                else            // folder
                {
                    // The folder branch has the same shape but reads the folder settings, so file
                    // and folder date columns are configured separately.
                    if (DocProvInfo.MetadataSettings.ImportFolderCreatedDate || DocProvInfo.MetadataSettings.ImportFolderModifiedDate)
                    {
                        if ((IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                        {
                            if (DocProvInfo.MetadataSettings.ImportFolderCreatedDate)
                                Columns = ResourceStrings.ColumnCreated();
                            if (DocProvInfo.MetadataSettings.ImportFolderModifiedDate)
                                Columns = Columns + ((Columns == "") ? ResourceStrings.ColumnModified() : ResourceStrings.ColumnCommaModified());

                            if (MetaDataFileErr)
                                Columns = Columns + ResourceStrings.ValuePlaceholders();
                            else
                                Columns = Columns + ResourceStrings.ColumnPlaceholders();
                        }
                    }
                }
            }
            return Columns;
        }

        /// <summary>
        /// Has the same structure as BuildDatesMetadata but for the created-by and modified-by
        /// columns. Example: only ImportFileModifiedBy enabled, IManMapp null and MetaDataFileErr
        /// true gives ColumnModifiedBy + ValuePlaceholders. A mapping that reports MapsCreated or
        /// MapsModified suppresses both author columns.
        /// </summary>
        private string BuildAuthorMetadata(bool isFile)
        {
            string Columns = "";
            if (DocProvInfo != null)
            {
                if (isFile == true)
                {
                    if ((DocProvInfo.MetadataSettings.ImportFileCreatedBy == true) || (DocProvInfo.MetadataSettings.ImportFileModifiedBy == true))
                    {
                        // Author columns are gated by the same IManMapp MapsCreated/MapsModified
                        // check as the date columns, not by separate author flags.
                        if ((IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                        {
                            if (DocProvInfo.MetadataSettings.ImportFileCreatedBy == true)
                                Columns = ResourceStrings.ColumnCreatedBy();
                            if (DocProvInfo.MetadataSettings.ImportFileModifiedBy == true)
                                Columns = Columns + ((Columns == "") ? ResourceStrings.ColumnModifiedBy() : ResourceStrings.ColumnCommaModifiedBy());

                            // The suffix follows MetaDataFileErr exactly as in BuildDatesMetadata.
                            if (MetaDataFileErr)
                                Columns = Columns + ResourceStrings.ValuePlaceholders();
                            else
                                Columns = Columns + ResourceStrings.ColumnPlaceholders();
                        }
                    }
                }
                else            // folder
                {
                    if (DocProvInfo.MetadataSettings.ImportFolderCreatedBy || DocProvInfo.MetadataSettings.ImportFolderModifiedBy)
                    {
                        if ((IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                        {
                            if (DocProvInfo.MetadataSettings.ImportFolderCreatedBy)
                                Columns = ResourceStrings.ColumnCreatedBy();
                            if (DocProvInfo.MetadataSettings.ImportFolderModifiedBy)
                                Columns = Columns + ((Columns == "") ? ResourceStrings.ColumnModifiedBy() : ResourceStrings.ColumnCommaModifiedBy());

                            if (MetaDataFileErr)
                                Columns = Columns + ResourceStrings.ValuePlaceholders();
                            else
                                Columns = Columns + ResourceStrings.ColumnPlaceholders();
                        }
                    }
                }
            }
            return Columns;
        }

        /// <summary>
        /// Returns a single approval-status fragment, or "" when the item type's approval option is
        /// Ignore or DocProvInfo is null. MetaDataFileErr selects the value form over the column
        /// form.
        /// </summary>
        private string BuildApprovalStatusMetadata(bool isFile)
        {
            string Columns = "";
            if (isFile == true)
            {
                if ((DocProvInfo != null) && (DocProvInfo.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.Ignore))
                {
                    // Unlike the date and author builders, the IManMapp mapping check only matters
                    // when AppConfig.MetadataOnly is true. Example: MetadataOnly false and
                    // IManMapp mapping both values still emits the approval column.
                    if ((AppConfig.MetadataOnly == false) || (IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                    {
                        if (MetaDataFileErr)
                            Columns = ResourceStrings.ValueIfApproved();
                        else
                            Columns = ResourceStrings.ApprovalStatus();
                    }

                }
            }
            else
            {
                // folder
                if ((DocProvInfo != null) && (DocProvInfo.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.Ignore))
                {
                    // The folder branch uses the folder approval option and folder-specific
                    // resources but the same gating as the file branch.
                    if ((AppConfig.MetadataOnly == false) || (IManMapp == null) || ((IManMapp.MapsCreated == false) && (IManMapp.MapsModified == false)))
                    {
                        if (MetaDataFileErr)
                            Columns = ResourceStrings.ValueIfFolderApproved();
                        else
                            Columns = ResourceStrings.FolderApprovalStatus();

                    }

                }
            }
            return Columns;
        }

        /// <summary>
        /// Creates a document in the folder that IManMapp maps the source URL to, and imports the
        /// local file at strPath into it. It returns true and sets targetItem only when the item
        /// was built, a mapped folder was found, and both ResolveExistingFile and ImportFile
        /// succeed. Otherwise targetItem stays null.
        /// </summary>
        private bool TryCreateTargetItem(RemoteDocument sourceItem, string strPath, out RemoteDocument targetItem)
        {
            bool created = false;
            string mappedFolder = string.Empty;
            targetItem = null;
            string fileName = string.Empty;
            string targetUrl = string.Empty;
            string relativeFolder = string.Empty;
            RemoteDocument newItem = null;

            try
            {
                string sourceUrl = sourceItem.FullUrl;
                // The file name is everything after the last separator. When there is no
                // separator, LastIndexOf gives -1, the start index becomes 0, and the whole URL is
                // kept.
                fileName = sourceUrl.Substring(sourceUrl.LastIndexOf(ResourceStrings.UrlSeparator()) + 1);
                mappedFolder = IManMapp.GetMappedFolder(AppConfig.UserResolver.SiteUrl, sourceItem.FullUrl);

                if (!string.IsNullOrEmpty(mappedFolder))
                {
                    // Drops WebUrl and one more character from the mapped folder to get a
                    // web-relative path. Example: a WebUrl of length 20 and a mapped folder of
                    // length 30 leave the 9 characters from index 21. A mapped folder shorter than
                    // that makes Substring throw, which the catch below turns into a false result.
                    relativeFolder = mappedFolder.Substring(AppConfig.UserResolver.WebUrl.Length + 1);
                    targetUrl = relativeFolder + ResourceStrings.UrlSeparator() + fileName;
                    newItem = AppConfig.UserResolver.CreateDocument(targetUrl);
                    // The item's date format is the configured date pattern, the separator
                    // resource and the time pattern, in that order.
                    newItem.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                    newItem.UserIdQuery = AppConfig2.DateFormats.UserIdQuery;
                    // Takes whatever DocumentMetadata holds at this moment, so that field has to
                    // be filled for this document before the call.
                    newItem.Metadata = DocumentMetadata;
                }
                else
                {
                    // An unmapped source is logged and added to ImportErrors. newItem stays null,
                    // so the method returns false without trying to import.
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodCreateTargetItem(), ResourceStrings.TargetFolderNotMapped(), sourceItem.FullUrl);
                    ImportErrors += ResourceStrings.TargetFolderNotMappedError();
                }
            }
            catch (Exception ex)
            {
                // Clearing mappedFolder makes the import check below fail even if newItem was
                // built before the exception.
                created = false;
                mappedFolder = string.Empty;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodCreateTargetItem(), ex.Message);
            }

            // The && order matters. ResolveExistingFile runs only for a built item with a mapped
            // folder, and ImportFile runs only if ResolveExistingFile returned true.
            if ((newItem != null) && !string.IsNullOrEmpty(mappedFolder) && ResolveExistingFile(newItem, 1.0) && ImportFile(newItem, strPath, false, false))
            {
                created = true;
                targetItem = newItem;
            }

            return created;
        }

        /// <summary>
        /// Assigns permissions to a target file or folder in one of two modes. AssignFromMapping
        /// reads the source's access rules and maps accounts and rights. AssignFromMetadataFile
        /// applies the MetadataPermissions entries as they are. For any other ACLMapping value, the
        /// only effect is that AccountSidMap is reset. Every exception is logged and swallowed, so
        /// a permission failure never stops the import.
        /// </summary>
        private void ApplyPermissionsMapping(RemoteDocument folderItem, SharePointItem fileItem, string strPath, bool isFile)
        {
            try
            {
                List<MappingUsers> permissions = new List<MappingUsers>();
                // AccountSidMap is rebuilt on each call, so ApplyUserPermissions sees only the
                // accounts from the current item's access rules. The share branch below does not
                // fill it.
                AccountSidMap = new Dictionary<string, string>();

                if (AppConfig2.NtfsOptions.ACLMapping == NTFSMappingOptions.AssignFromMapping)
                {

                    // The drive letter is passed to the DomainHelper share and display-name calls
                    // below.
                    string driveLetter = DomainHelper.GetDriveLetter(strPath);

                    if (isFile == true)
                    {
                        NetworkCredential cred = null;
                        string serverName = AppConfig2.NtfsOptions.ServerName;
                        string shareName = string.Empty;
                        // A stored credential for the configured server is optional. Without one,
                        // cred stays null and the DomainHelper calls receive null.
                        if (CredentialStore.HasCredential(serverName))
                        {
                            cred = (NetworkCredential)CredentialStore.GetCredential(serverName);
                        }

                        // The share branch is taken only for files when SharePermissions is
                        // AssignShare and DomainHelper resolves a share name into shareName. Every
                        // other file takes the access-rule branch in the else block.
                        if (isFile == true && AppConfig2.NtfsOptions.SharePermissions == SharePermissionsOptions.AssignShare && DomainHelper.GetShareName(strPath, driveLetter, cred, ref shareName) == true)
                        {

                            // The ShareMapping user list is the starting set of explicit account
                            // mappings. It is read from this settings object before
                            // CurrentPermissionsMapping is replaced.
                            CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.ShareMapping, true, false);
                            List<MappingUsers> fileShareMappingFields = new List<MappingUsers>();
                            string ShareException = string.Empty;
                            fileShareMappingFields = CurrentPermissionsMapping.PermissionsMapping.UsersList;
                            // Share lookup errors are reported through ShareException instead of a
                            // thrown exception. An empty string means the returned account
                            // dictionary can be used.
                            Dictionary<string, string> fileSharedetails = DomainHelper.GetShareDetailAccounts(driveLetter, shareName, cred, ref ShareException);

                            if (string.IsNullOrEmpty(ShareException))
                            {
                                // CurrentPermissionsMapping now holds the FolderFile settings. Its
                                // DomainsList drives the domain translation below, while the user
                                // list loaded from ShareMapping stays in fileShareMappingFields.
                                CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.FolderFile, false, true);
                                foreach (KeyValuePair<string, string> ShareAccess in fileSharedetails)
                                {


                                    // The new entry starts by mapping the trimmed account to
                                    // itself. Its Destination is rewritten after domain
                                    // translation.
                                    MappingUsers inClaim = new MappingUsers(ShareAccess.Key.Trim(), ShareAccess.Key.Trim());
                                    bool found = false;

                                    foreach (MappingUsers objMaUser in fileShareMappingFields)
                                    {
                                        // Explicit mappings win. An account that already appears
                                        // as a Source, compared trimmed and case-insensitively, is
                                        // not added again.
                                        if (string.Equals(objMaUser.Source, ShareAccess.Key.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            found = true;
                                            break;
                                        }
                                    }


                                    if (found == false)
                                    {
                                        string type = DomainHelper.GetUserType(inClaim.Source);
                                        string user = DomainHelper.GetLoginName(inClaim.Source);


                                        // Each DomainsList entry lists source domains separated by
                                        // commas. The break only leaves the current entry, so
                                        // later entries are checked against the already replaced
                                        // type. Example: with "A,B"→"C" and then "C"→"D", a type
                                        // of "b" ends up as "D".
                                        foreach (MappingDomains objMapMDomain in CurrentPermissionsMapping.PermissionsMapping.DomainsList)
                                        {
                                            string[] DomainsName = objMapMDomain.Source.Split(',');
                                            foreach (string tmpEachDomainFromSource in DomainsName)
                                            {
                                                if (string.Equals(tmpEachDomainFromSource.Trim(), type.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    type = objMapMDomain.Destination;
                                                    break;
                                                }
                                            }
                                        }
                                        // A domain containing a dot is appended after
                                        // LoginDotUser. Any other non-empty domain is put before
                                        // LoginBackSlashUser. Example: type "corp.example" and
                                        // user "jdoe" give "jdoe" + LoginDotUser + "corp.example".
                                        // Unlike the access-rule branches, this one does not skip
                                        // the case where type equals user.
                                        if (!string.IsNullOrEmpty(type))
                                        {
                                            if (type.Contains('.'))
                                            {
                                                user = user + ResourceStrings.LoginDotUser() + type;
                                            }
                                            else
                                            {
                                                user = type + ResourceStrings.LoginBackSlashUser() + user;
                                            }
                                        }
                                        inClaim.Destination = user;
                                        fileShareMappingFields.Add(inClaim);
                                    }
                                }

                                // ApplySharePermissions receives both the merged mapping list and
                                // the raw share account details, and handles the file from here.
                                ApplySharePermissions(fileItem, strPath, fileShareMappingFields, fileSharedetails);
                            }
                            else
                            {
                                // When the share lookup fails, no permissions are applied to this
                                // file, and the lookup error plus a "skipped" note are added to
                                // PermissionErrors.
                                PermissionErrors = PermissionErrors + ShareException + ResourceStrings.AddingNTFSPermissionsSkipped();
                            }
                        }
                        else
                        {
                            // The access-rule branch also starts from the ShareMapping user list,
                            // then switches CurrentPermissionsMapping to FolderFile for domain
                            // translation, in the same order as the share branch.
                            CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.ShareMapping, true, false);
                            permissions = CurrentPermissionsMapping.PermissionsMapping.UsersList;
                            CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.FolderFile, false, true);
                            // Each rule's IdentityReference is cast to SecurityIdentifier. A rule
                            // whose identity is not a SID throws at the cast, and the outer catch
                            // then abandons the remaining rules.
                            foreach (FileSystemAccessRule objAccessRule in DomainHelper.GetSharePermissions(strPath))
                            {
                                string domainkey = string.Empty;
                                MappingUsers ushare = new MappingUsers(DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference), DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference));

                                // Keys are stored lower-cased for lookup by ApplyUserPermissions.
                                // domainkey is the display name from its first backslash onward,
                                // backslash included. Example: "DOM\jdoe" gives the key "dom\jdoe"
                                // and the domainkey "\jdoe". A name with no backslash passes "" to
                                // GetUserName.
                                string key = DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).ToLower(CultureInfo.CurrentCulture);
                                if (key.Contains('\\'))
                                {
                                    domainkey = DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).Substring(DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).IndexOf('\\'));
                                }
                                string key1 = DomainHelper.GetUserName(domainkey);
                                string destinationKey = DomainHelper.GetUserName(domainkey);
                                // Each key maps to the rule's SID string. The first rule that
                                // produces a key keeps it, and later rules with the same key are
                                // ignored, so AccountSidMap.Add never sees a duplicate.
                                if (!AccountSidMap.ContainsKey(key))
                                {
                                    AccountSidMap.Add(key, objAccessRule.IdentityReference.Value.ToString());

                                }
                                if (!string.IsNullOrEmpty(key1) && !AccountSidMap.ContainsKey(key1))
                                {
                                    AccountSidMap.Add(key1, objAccessRule.IdentityReference.Value.ToString());

                                }
                                if (!string.IsNullOrEmpty(destinationKey) && !AccountSidMap.ContainsKey(destinationKey))
                                {
                                    AccountSidMap.Add(destinationKey, objAccessRule.IdentityReference.Value.ToString());
                                }

                                // Accounts already listed as a Source in the explicit mappings,
                                // compared case-insensitively, are left alone. Only unlisted
                                // accounts get an automatic mapping.
                                bool found = false;
                                foreach (MappingUsers objMaUser in permissions)
                                {
                                    if (string.Equals(objMaUser.Source, DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        found = true;
                                        break;
                                    }

                                }
                                if (found == false)
                                {
                                    string type = DomainHelper.GetUserType(ushare.Source);
                                    string user = DomainHelper.GetLoginName(ushare.Source);


                                    foreach (MappingDomains objMapMDomain in CurrentPermissionsMapping.PermissionsMapping.DomainsList)
                                    {
                                        string[] DomainsName = objMapMDomain.Source.Split(',');
                                        foreach (string tmpEachDomainFromSource in DomainsName)
                                        {
                                            if (string.Equals(tmpEachDomainFromSource.Trim(), type.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                type = objMapMDomain.Destination;
                                                break;
                                            }
                                        }
                                    }
                                    // When the translated domain equals the login name, ignoring
                                    // case, the login is kept unchanged instead of being combined
                                    // with itself.
                                    if (!string.IsNullOrEmpty(type) && !string.Equals(type, user, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (type.Contains('.'))
                                        {
                                            user = user + ResourceStrings.LoginDotUser() + type;
                                        }
                                        else
                                        {
                                            user = type + ResourceStrings.LoginBackSlashUser() + user;
                                        }
                                    }
                                    ushare.Destination = user;
                                    permissions.Add(ushare);
                                }
                            }
                            // Existing items get permissions only when ExistingItemPermissions is
                            // not Skip, and new items always get them. The final true marks the
                            // call as a file call in ApplyUserPermissions.
                            if (IsNewItem == false)
                            {
                                if (AppConfig2.NtfsOptions.ExistingItemPermissions != ExistingItemPermissionsOptions.Skip)
                                {
                                    ApplyUserPermissions(null, fileItem, strPath, permissions, true);
                                }
                            }
                            else
                            {
                                ApplyUserPermissions(null, fileItem, strPath, permissions, true);
                            }
                        }
                    }
                    else
                    {
                        // The folder path repeats the file access-rule branch, filling
                        // AccountSidMap and the same mapping list, but it targets folderItem and
                        // passes false for the file flag.
                        CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.ShareMapping, true, false);
                        permissions = CurrentPermissionsMapping.PermissionsMapping.UsersList;
                        CurrentPermissionsMapping = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.FolderFile, false, true);
                        foreach (FileSystemAccessRule objAccessRule in DomainHelper.GetSharePermissions(strPath))
                        {
                            string domanKey = string.Empty;
                            MappingUsers inClaim = new MappingUsers(DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference), DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference));
                            string key = DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).ToLower(CultureInfo.CurrentCulture);
                            if (key.Contains('\\'))
                            {
                                domanKey = DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).Substring(DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference).IndexOf('\\'));
                            }
                            string key1 = DomainHelper.GetUserName(domanKey);
                            string destinationKey = DomainHelper.GetUserName(domanKey);
                            // Same first-one-wins key handling as the file branch. The lower-cased
                            // full display name and the GetUserName results all point to the same
                            // SID.
                            if (!AccountSidMap.ContainsKey(key))
                            {
                                AccountSidMap.Add(key, objAccessRule.IdentityReference.Value.ToString());

                            }
                            if (!string.IsNullOrEmpty(key1) && !AccountSidMap.ContainsKey(key1))
                            {
                                AccountSidMap.Add(key1, objAccessRule.IdentityReference.Value.ToString());

                            }
                            if (!string.IsNullOrEmpty(destinationKey) && !AccountSidMap.ContainsKey(destinationKey))
                            {
                                AccountSidMap.Add(destinationKey, objAccessRule.IdentityReference.Value.ToString());
                            }

                            bool found = false;
                            foreach (MappingUsers objMaUser in permissions)
                            {
                                if (string.Equals(objMaUser.Source, DomainHelper.GetLogicDisplayName(driveLetter, (SecurityIdentifier)objAccessRule.IdentityReference), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    found = true;
                                    break;
                                }

                            }

                            if (found == false)
                            {
                                string type = DomainHelper.GetUserType(inClaim.Source);
                                string user = DomainHelper.GetLoginName(inClaim.Source);


                                foreach (MappingDomains objMapMDomain in CurrentPermissionsMapping.PermissionsMapping.DomainsList)
                                {
                                    string[] DomainsName = objMapMDomain.Source.Split(',');
                                    foreach (string tmpEachDomainFromSource in DomainsName)
                                    {
                                        if (string.Equals(tmpEachDomainFromSource.Trim(), type.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            type = objMapMDomain.Destination;
                                            break;
                                        }
                                    }
                                }
                                // Same destination formatting as the file branch: a dotted domain
                                // becomes a suffix, another domain becomes a prefix, and a domain
                                // equal to the login is dropped.
                                if (!string.IsNullOrEmpty(type) && !string.Equals(type, user, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (type.Contains('.'))
                                    {
                                        user = user + ResourceStrings.LoginDotUser() + type;
                                    }
                                    else
                                    {
                                        user = type + ResourceStrings.LoginBackSlashUser() + user;
                                    }
                                }
                                inClaim.Destination = user;
                                permissions.Add(inClaim);
                            }
                        }
                        // Folder permissions are skipped only when isFileUpdate is true,
                        // FolderExists is CreateNewVersion and ExistingItemPermissions is Skip. In
                        // every other case they are applied.
                        if (isFileUpdate == true && AppConfig2.CheckInSettings.FolderExists == ImportOptions.ExistingFileSettingsOptions.CreateNewVersion)
                        {
                            if (AppConfig2.NtfsOptions.ExistingItemPermissions != ExistingItemPermissionsOptions.Skip)
                            {
                                ApplyUserPermissions(folderItem, null, strPath, permissions, false);
                            }
                        }
                        else
                        {
                            ApplyUserPermissions(folderItem, null, strPath, permissions, false);
                        }
                    }


                }
                else if (AppConfig2.NtfsOptions.ACLMapping == NTFSMappingOptions.AssignFromMetadataFile)
                {

                    // In metadata-file mode each entry's key is the target account and its value
                    // the rights. They go to SetItemPermissions directly, with no access-rule
                    // lookup, domain translation or AccountSidMap entries.
                    foreach (var perds in MetadataPermissions)
                    {
                        if (isFile == true)
                        {
                            SetItemPermissions(null, fileItem, perds.Key, perds.Value, strPath, true);
                        }
                        else
                        {
                            SetItemPermissions(folderItem, null, perds.Key, perds.Value, strPath, false);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the permission work for this item part-way. It is only
                // logged, so permissions already set stay and the rest are not applied.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MapNTFSPermissionsImports(), ex.Message);
            }
        }

        /// <summary>
        /// For each mapped user, it finds the source account's SID in AccountSidMap, asks
        /// DomainHelper for that SID's effective rights on the path, and maps those rights to
        /// destination permission names through NtfsPermissionsMapping. It then applies the names,
        /// or, when MetaDataFileErr is set, only checks that the destination account exists on the
        /// site.
        /// </summary>
        private void ApplyUserPermissions(RemoteDocument folderItem, SharePointItem fileItem, string folder, List<MappingUsers> TmpMappingFieldsList, bool check)
        {
            try
            {
                FileSystemRights MaxAccesRights;
                List<string> TmpRightsList;
                string sourcePerm;
                string destinationPerm;
                PermissionsMappingSettings NTFSMappingFields;
                string outPostname;
                string permissionName;

                foreach (MappingUsers objMapUser in TmpMappingFieldsList)
                {
                    TmpRightsList = new List<string>();
                    // The source is lower-cased to match the lower-cased keys that
                    // ApplyPermissionsMapping stored in AccountSidMap.
                    sourcePerm = objMapUser.Source.ToLower(CultureInfo.CurrentCulture);
                    destinationPerm = objMapUser.Destination;
                    NTFSMappingFields = null;

                    TmpRightsList.Clear();
                    // An account with no access rule on the item, such as a pre-listed mapping
                    // entry, is not in the map, so outPostname stays null and null is passed on.
                    AccountSidMap.TryGetValue(sourcePerm, out outPostname);

                    MaxAccesRights = DomainHelper.GetApplicablePermission(folder, "", outPostname);

                    NTFSMappingFields = PermissionsMappingSettings.Create(AppConfig2.NtfsOptions.NtfsPermissionsMapping, false, false);
                    foreach (MappingPermissions objMapSwith in NTFSMappingFields.PermissionsMapping.PermissionsList)
                    {
                        try
                        {
                            // One configured name is replaced with another resource name before
                            // parsing, so a mapping entry using the first name still resolves to a
                            // FileSystemRights value.
                            permissionName = objMapSwith.Source.Trim();
                            if (string.Equals(permissionName, ResourceStrings.NTFSWriteAttribute(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                permissionName = ResourceStrings.NTFSWriteAttributePermission();
                            }
                            // Enum.Parse ignores case and accepts comma-separated flag names. An
                            // unknown name throws ArgumentException, and the catch below skips
                            // only that mapping entry.
                            FileSystemRights fsRights = (FileSystemRights)Enum.Parse(typeof(FileSystemRights), permissionName, true);
                            if (NTFSMappingFields.IncludeLowerPermissions())
                            {
                                // With lower permissions included, every configured right whose
                                // flags are all contained in the account's rights maps; otherwise
                                // only an exact value match maps.
                                if ((MaxAccesRights & fsRights) == fsRights)
                                {
                                    TmpRightsList.AddRange(objMapSwith.Destination.Split(','));
                                }
                            }
                            else
                            {
                                // Exact mode needs the whole rights value to be equal. Example: an
                                // account with Modify matches a Modify entry but not a Read entry,
                                // whereas the inclusive mode above matches both because Modify
                                // contains the Read flags.
                                if (fsRights.CompareTo(MaxAccesRights) == 0)
                                {
                                    // A Destination can name several target permissions separated
                                    // by commas. Overlapping entries can add the same name twice,
                                    // which Distinct removes before the names are applied.
                                    TmpRightsList.AddRange(objMapSwith.Destination.Split(','));
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.ErrorCreatingNTFSPermissions(), ResourceStrings.NTFSPermission(), ex.Message);
                        }
                    }
                    // When MetaDataFileErr is set, no permissions are applied. The destination is
                    // only checked as a site group member or site user, and an unknown account is
                    // recorded in PermissionErrors.
                    if (!MetaDataFileErr)
                    {
                        if (TmpRightsList.Count > 0)
                        {
                            SetItemPermissions(folderItem, fileItem, destinationPerm, TmpRightsList.Distinct().ToList(), folder, check);
                        }
                        else
                        {
                            // The check flag only selects the log wording, file or folder, when no
                            // mapped right matched the account.
                            if (check == true)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodSetNtfsPermissions(), ResourceStrings.CannotSetNTFSPermissions() + sourcePerm + ResourceStrings.ManagedPermissions(), folder);
                            }
                            else
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.MethodSetNtfsPermissions(), ResourceStrings.CannotSetNTFSPermissions() + sourcePerm + ResourceStrings.ReadPermissions(), folder);
                            }
                        }
                    }
                    else if (!IsUserInSiteGroup(destinationPerm) && !IsSiteUser(destinationPerm))
                    {
                        PermissionErrors = PermissionErrors + ResourceStrings.NTFSAccountError1() + destinationPerm + ResourceStrings.NTFSAccountError2();
                    }

                }
            }
            catch (Exception ex)
            {
                // An exception outside the per-entry catch stops processing for all remaining
                // users in the list. It is logged and not rethrown.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportLogCategory(), ResourceStrings.ErrorImportingNTFSPermissions(), ResourceStrings.NTFSPermission(), ex.Message);
            }
        }

    }
}
