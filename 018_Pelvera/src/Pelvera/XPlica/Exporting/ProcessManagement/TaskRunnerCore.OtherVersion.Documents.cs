/*
 * Exports documents, their version entries, list-item attachments and web part files into a
 * destination library, and reports each outcome through shared runner state rather than
 * exceptions. PrepareDocument or PrepareDocumentForFolder first copies an item's metadata into
 * instance fields and resolves where it goes; the attachment and web part exporters then push
 * bytes either through one web service call or through a container stream write;
 * PostFileExportProcessing applies check-out or check-in afterwards. Every method catches its own
 * exceptions, logs them through WriteToLog, and signals failure through returnErrorNumber,
 * returnErrorMessage and returnErrorDescription. Successful uploads raise exportedAttachments and
 * displayStatus and set currentStatus, and most export paths end with ResetCounters, so callers
 * must read these fields right after each call.
 */
using System;
using System.Text;
using System.IO;
using System.Collections.ObjectModel;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.Office.Utils;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Logging;
using Pelvera.XPlica;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	/// <summary>
	/// The methods below pass results through instance fields of the runner such as sitem,
	/// currentItem, the returnError fields and the size counters, so whatever one call writes stays
	/// visible until a later call overwrites it.
	/// </summary>
	public class TaskRunnerCore: TaskRunnerBase
    {
        #region "methods"

        /// <summary>
        /// Joins the folder URL, PATH_SEPERATOR_STRING and the file name into the item path, and
        /// reports true only when that item has file content (HasRowFile). Any lookup failure is
        /// logged and yields false, so a caller cannot tell an absent file from a failed lookup.
        /// The fetched item is disposed in finally on every path.
        /// </summary>
        private bool IsFileExistsInLibrary(string fileName, string currentLibraryFolderRelativeURL)
        {
            bool isFileExists = false;
            Item spItem = null;
            try
            {
                spItem = sitem.GetItem(fileName, currentLibraryFolderRelativeURL + Constants.PATH_SEPERATOR_STRING + fileName);
                isFileExists = spItem.HasRowFile();
            }
            catch (Exception exUnexpected)
            {
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
            }
            finally
            {
                if (spItem != null)
                {
                    spItem.Dispose();
                    spItem = null;
                }
            }
            return isFileExists;
        }

        /// <summary>
        /// Builds a replacement name by inserting a suffix between the base name and the extension,
        /// and also stores it in the returnFileName field. The suffix is AlternateFileNameTag with
        /// TAG_ID, TAG_CURRENTDATETIME and TAG_VERSION substituted; with no tag configured the
        /// suffix is empty and the input name comes back unchanged, unless version is above 10.
        /// </summary>
        private string GetAlternateFileName(string fileNameWithSuffix, int version)
        {
            string retVal = string.Empty;
            string fNoExt = string.Empty;
            string fExt = string.Empty;
            // Cleared first so that an exception before the final assignment makes the method
            // return an empty string instead of the name from a previous call.
            returnFileName = string.Empty;

            try
            {
                // Splits at the last separator so only the final extension is set apart: for
                // a<sep>b<sep>c, fNoExt is a<sep>b and fExt is <sep>c, with the separator kept on
                // the extension. A name with no separator stays whole in fNoExt and gets an empty
                // extension.
                if (fileNameWithSuffix.Contains(Constants.EXT_SEPERATOR))
                {
                    fExt = fileNameWithSuffix.Substring(fileNameWithSuffix.LastIndexOf(Constants.EXT_SEPERATOR));
                    fNoExt = fileNameWithSuffix.Substring(0, fileNameWithSuffix.LastIndexOf(Constants.EXT_SEPERATOR));
                }
                else
                {
                    fNoExt = fileNameWithSuffix;
                }
                if (!string.IsNullOrEmpty(ItemOptions.AlternateFileNameTag))
                {
                    retVal = ItemOptions.AlternateFileNameTag;
                    // Each Replace substitutes every occurrence of its tag; with version 3, for
                    // example, every TAG_VERSION in the tag becomes "3".
                    retVal = retVal.Replace(Constants.TAG_ID, GetSPItemID());
                    retVal = retVal.Replace(Constants.TAG_CURRENTDATETIME, System.DateTime.Now.ToString(XPConstants.CURRENT_DATETIME_FORMAT));
                    retVal = retVal.Replace(Constants.TAG_VERSION, version.ToString());
                }
                // Above version 10 the configured tag is dropped and the suffix is only the
                // current date-time in CURRENT_DATETIME_FORMAT; version 11 therefore gives base +
                // timestamp + extension even when no tag is configured.
                if (version > 10)
                {
                    retVal = System.DateTime.Now.ToString(XPConstants.CURRENT_DATETIME_FORMAT);
                }
                returnFileName = fNoExt + retVal + fExt;
            }
            catch (Exception exUnexpected)
            {
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
            }
            return returnFileName;
        }

        /// <summary>
        /// Runs after a document has been written: it re-reads the copy from the destination folder
        /// under its cut file name and, if that copy has file content, applies the check-out or
        /// check-in chosen in FileOptions.DocumentStatus. Any other status value leaves the
        /// document as it is.
        /// </summary>
        private void PostFileExportProcessing(Item documentItem, StoreItem spDocLibItem)
        {
            bool retVal = true;
            Item newDocumentItem = null;
            try
            {
                // cutFileName has to shorten the name the same way it did when the file was
                // written; otherwise the lookup at the destination misses the copy and no status
                // change happens.
                string tempFileName = cutFileName(documentItem.GetFileName());
                newDocumentItem = sitem.GetItem(tempFileName, spDocLibItem.GetFolderRelativeURL() + Constants.PATH_SEPERATOR_STRING + tempFileName);
                if (newDocumentItem.HasRowFile())
                {
                    int tempInt = 0;

                    // The error fields are cleared once the copy is confirmed, so errors from
                    // earlier steps for this document are no longer reported after this point.
                    returnErrorNumber = tempInt;
                    returnErrorDescription = string.Empty;
                    returnErrorMessage = string.Empty;
                    switch (FileOptions.DocumentStatus)
                    {
                        case Model.FileOptions.DocumentStatusOptions.CheckOut:
                            // Master page files skip the status change; the return still runs the
                            // finally block, which disposes the item, and retVal stays true so no
                            // error is recorded.
                            if (newDocumentItem.IsLibraryMasterPageFile())
                            { return; }
                            retVal = updateCheckoutStatus(newDocumentItem);
                            break;

                        case Model.FileOptions.DocumentStatusOptions.CheckIn:
                            if (newDocumentItem.IsLibraryMasterPageFile())
                            { return; }
                            retVal = updateCheckInStatus(newDocumentItem);
                            break;
                    }

                }
            }
            catch (Exception exUnexpected)
            {
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_DOCUMENTUMM, XPConstants.EXPORTLOG_EXPORTINGPROCESS_POSTFILEEXPORTPROCESSING, exUnexpected.Message);
            }
            finally
            {
                if (newDocumentItem != null)
                {
                    newDocumentItem.Dispose();
                    newDocumentItem = null;
                }
                // Only a false result from updateCheckoutStatus or updateCheckInStatus reaches
                // here, since retVal starts true and the catch block does not change it; that case
                // records error -6 and resets the counters.
                if (retVal == false)
                {
                    returnErrorNumber = -6;
                    ResetCounters();
                }
            }
        }
 
        /// <summary>
        /// Captures the same metadata as PrepareDocument, but then calls ResolveDestinationFolder,
        /// which receives both the library and folder ref parameters, instead of choosing between
        /// AutoAddMetadata and DeterminePathAndFilename. Returns false for a null item, an
        /// unrecognised item type or any exception; only the exception case also sets error -1 with
        /// ERROR_INACCESSIBLEFILESYSTEMLOCATION_DESC.
        /// </summary>
        private bool PrepareDocumentForFolder(StoreItem spDocLibItem, object spItem, ref SharePointItem spCurrentLibraryItem, ref StoreItem spCurrentFolderItem)
        {
            bool retVal = true;
            string spItemTempLocation = string.Empty;
            string spDocLibItemTemp = string.Empty;
            SharePointItem spItemTemp = null;
            try
            {
                if (spItem != null)
                {
                    // Reset first so that, when the type checks below reject the item, these
                    // fields hold MinValue instead of the previous item's dates.
                    spSPItemLastModifiedDateTime = DateTime.MinValue;
                    spSPItemCreationDateTime = DateTime.MinValue;

                    // An exact type comparison, so a subclass of SharePointItem or
                    // SharePointVersionItem matches neither branch and the item is rejected.
                    if (typeof(SharePointItem).Equals(spItem.GetType()))
                    {
                        spItemTemp = spItem as SharePointItem;
                        spItemTempLocation = spItemTemp.GetFileName();
                        spDocLibItemID = spItemTemp.GetSPId();
                        spDocLibItemTemp = spItemTemp.GetDocumentLibraryLocation();
                        spItemVersion = Constants.VERSION_LABEL_DEFAULT;
                        spItemType = XPConstants.SPITEM_TYPE_VERSION_DOCUMENT;
                        // The item counts as a major version only when its minor number equals
                        // VERSION_MINOR_ZERO.
                        isMajorVersion = (spItemTemp.GetMajorAndMinorVersion().Minor == Constants.VERSION_MINOR_ZERO);
                        spSPItemLastModifiedDateTime = spItemTemp.GetLastModifiedDateTime();
                        spSPItemCreationDateTime = spItemTemp.GetCreationDateTime();
                        spItemDocumentType = spItemTemp.GetDocumentType();
                        SPItemApprovalStatus = spItemTemp.GetApprovalStatus();
                        SPItemSPPublishingPageLayout = spItemTemp.GetSPPublishingPageLayout();
                        SPItemIsPublishBranch = spItemTemp.GetIsPublishBranch();
                        SPItemisPublish = spItemTemp.GetIsPublish();
                        // FillItemMetadata runs after all the fields above are set, so it sees
                        // this item's values.
                        FillItemMetadata();
                    }
                    else
                    {
                        // A version entry supplies its own version number, dates and major flag,
                        // while its file name, id, library location, document type and publishing
                        // values are read from ParentSharePointItem.
                        if (typeof(SharePointVersionItem).Equals(spItem.GetType()))
                        {
                            SharePointVersionItem spItemVersionTemp = spItem as SharePointVersionItem;
                            spItemTempLocation = spItemVersionTemp.ParentSharePointItem.GetFileName();
                            spDocLibItemID = spItemVersionTemp.ParentSharePointItem.GetSPId();
                            spDocLibItemTemp = spItemVersionTemp.ParentSharePointItem.GetDocumentLibraryLocation();
                            // Version entries get a label built from
                            // SUPPORTED_VERSIONS_LABEL_FORMAT and the major.minor version, while a
                            // plain item above always gets VERSION_LABEL_DEFAULT.
                            spItemVersion = string.Format(XPConstants.SUPPORTED_VERSIONS_LABEL_FORMAT, spItemVersionTemp.GetMajorAndMinorVersion().ToString());
                            spItemType = XPConstants.SPITEM_TYPE_VERSIONED_DOCUMENT;
                            isMajorVersion = (spItemVersionTemp.GetMajorAndMinorVersion().Minor == Constants.VERSION_MINOR_ZERO);
                            spSPItemLastModifiedDateTime = spItemVersionTemp.GetLastModifiedDateTime();
                            spSPItemCreationDateTime = spItemVersionTemp.GetCreationDateTime();

                            spItemDocumentType = spItemVersionTemp.ParentSharePointItem.GetDocumentType();
                            SPItemApprovalStatus = spItemVersionTemp.ParentSharePointItem.GetApprovalStatus();
                            SPItemSPPublishingPageLayout = spItemVersionTemp.ParentSharePointItem.GetSPPublishingPageLayout();
                            SPItemIsPublishBranch = spItemVersionTemp.ParentSharePointItem.GetIsPublishBranch();
                            SPItemisPublish = spItemVersionTemp.ParentSharePointItem.GetIsPublish();
                            FillItemMetadata();
                        }
                        else
                        {
                            retVal = false;
                        }
                    }
                }
                else
                {
                    retVal = false;
                }
                if (retVal == true)
                {
                    // The current library location is set before the destination is resolved, so
                    // ResolveDestinationFolder works against this item's library.
                    SetCurrentLibraryLocation(spDocLibItemTemp);
                    spItemTempLocation = cutFileName(spItemTempLocation);
                    ResolveDestinationFolder(spDocLibItem, spDocLibItemTemp, ref spCurrentLibraryItem, ref spCurrentFolderItem);
                }
            }
            catch (Exception exUnexpected)
            {
                retVal = false;
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
                returnErrorNumber = -1;
                returnErrorMessage = XPConstants.ERROR_INACCESSIBLEFILESYSTEMLOCATION_DESC;
                returnErrorDescription = exUnexpected.Message;
            }
            return retVal;
        }

        /// <summary>
        /// Copies the attachments of spItemTemp's container to spDestinationItem one at a time. The
        /// loop runs only when sitem.HasAttachments() is true, while the attachment list itself
        /// comes from spItemTemp. Each attachment has its own try block, so a failed read or upload
        /// is logged and the loop moves on to the next one.
        /// </summary>
        private void ExportItemAttachments(SharePointItem spItemTemp, SharePointItem spDestinationItem)
        {
            Item readCurVerItem = null;
            System.IO.Stream retStream = null;
            try
            {
                if (sitem.HasAttachments())
                {
                    currentItem.EnsureItemLoaded();
                    if (spItemTemp.GetContainer() != null && spItemTemp.GetContainer().GetAttachmentCollection().Count > 0)
                    {
                        foreach (string itemAttachment in spItemTemp.GetContainer().GetAttachmentCollection())
                        {
                            try
                            {
                                readCurVerItem = spItemTemp.GetContainer().ReadAttachment(itemAttachment);
                                exportingFileName = readCurVerItem.GetDocumentLibraryLocation();
                                // AttachmentSize holds this attachment's size and is what
                                // ExportAttachmentStream adds to displayStatus on success;
                                // spSPItemAttachmentSize keeps the running total over all
                                // attachments of the item.
                                AttachmentSize = GetFileSize(readCurVerItem.GetFileSize());
                                SPItemAttachmentSize = AttachmentSize.ToString();
                                spSPItemAttachmentSize += AttachmentSize;

                                retStream = readCurVerItem.GetRowFile();
                                // An attachment with no stream, or a call with no destination, is
                                // skipped without logging, after its size has already been added
                                // to the totals.
                                if (retStream != null && spDestinationItem != null)
                                {
                                    ExportAttachmentStream(retStream, spDestinationItem, readCurVerItem.GetFileName());
                                }
                            }
                            catch (Exception exUnexpected)
                            {
                                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT_ATTACHMENT, exUnexpected.Message);
                            }
                        }
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT_ATTACHMENT, exUnexpected.Message);
            }
        }

        /// <summary>
        /// Captures one document or version entry into the runner's per-item fields and sets the
        /// current library location. It then either adds metadata automatically
        /// (ExportAttributeOptions equal to 1) or works out the destination path and name through
        /// DeterminePathAndFilename, which receives spCurrentLibraryItem. Returns true only when
        /// the item was a recognised type and no step threw; a null item or another type returns
        /// false without setting any error fields.
        /// </summary>
        private bool PrepareDocument(StoreItem spDocLibItem, object spItem, ref SharePointItem spCurrentLibraryItem)
        {
            bool retVal = true;
            string spItemTempLocation = string.Empty;
            string spDocLibItemTemp = string.Empty;
            SharePointItem spItemTemp = null;
            try
            {
                if (spItem != null)
                {
                    spSPItemLastModifiedDateTime = DateTime.MinValue;
                    spSPItemCreationDateTime = DateTime.MinValue;

                    if (typeof(SharePointItem).Equals(spItem.GetType()))
                    {
                        spItemTemp = spItem as SharePointItem;
                        spItemTempLocation = spItemTemp.GetFileName();
                        spDocLibItemID = spItemTemp.GetSPId();
                        spDocLibItemTemp = spItemTemp.GetDocumentLibraryLocation();
                        spItemVersion = Constants.VERSION_LABEL_DEFAULT;
                        spItemType = XPConstants.SPITEM_TYPE_VERSION_DOCUMENT;
                        isMajorVersion = (spItemTemp.GetMajorAndMinorVersion().Minor == Constants.VERSION_MINOR_ZERO);
                        spSPItemLastModifiedDateTime = spItemTemp.GetLastModifiedDateTime();
                        spSPItemCreationDateTime = spItemTemp.GetCreationDateTime();
                        spItemDocumentType = spItemTemp.GetDocumentType();
                        SPItemApprovalStatus = spItemTemp.GetApprovalStatus();
                        SPItemSPPublishingPageLayout = spItemTemp.GetSPPublishingPageLayout();
                        SPItemIsPublishBranch = spItemTemp.GetIsPublishBranch();
                        SPItemisPublish = spItemTemp.GetIsPublish();
                        FillItemMetadata();
                    }
                    else
                    {
                        if (typeof(SharePointVersionItem).Equals(spItem.GetType()))
                        {
                            SharePointVersionItem spItemVersionTemp = spItem as SharePointVersionItem;
                            spItemTempLocation = spItemVersionTemp.ParentSharePointItem.GetFileName();
                            spDocLibItemID = spItemVersionTemp.ParentSharePointItem.GetSPId();
                            spDocLibItemTemp = spItemVersionTemp.ParentSharePointItem.GetDocumentLibraryLocation();
                            spItemVersion = string.Format(XPConstants.SUPPORTED_VERSIONS_LABEL_FORMAT, spItemVersionTemp.GetMajorAndMinorVersion().ToString());
                            spItemType = XPConstants.SPITEM_TYPE_VERSIONED_DOCUMENT;
                            isMajorVersion = (spItemVersionTemp.GetMajorAndMinorVersion().Minor == Constants.VERSION_MINOR_ZERO);
                            spSPItemLastModifiedDateTime = spItemVersionTemp.GetLastModifiedDateTime();
                            spSPItemCreationDateTime = spItemVersionTemp.GetCreationDateTime();

                            spItemDocumentType = spItemVersionTemp.ParentSharePointItem.GetDocumentType();
                            SPItemApprovalStatus = spItemVersionTemp.ParentSharePointItem.GetApprovalStatus();
                            SPItemSPPublishingPageLayout = spItemVersionTemp.ParentSharePointItem.GetSPPublishingPageLayout();
                            SPItemIsPublishBranch = spItemVersionTemp.ParentSharePointItem.GetIsPublishBranch();
                            SPItemisPublish = spItemVersionTemp.ParentSharePointItem.GetIsPublish();
                            FillItemMetadata();

                        }
                        else
                        {
                            retVal = false;
                        }
                    }
                }
                else
                {
                    retVal = false;
                }
                if (retVal == true)
                {
                    SetCurrentLibraryLocation(spDocLibItemTemp);
                    spItemTempLocation = cutFileName(spItemTempLocation);
                    if (AutoGetAttributeFlag.ExportAttributeOptions == 1)
                    {
                        // When retVal is still true the item was one of the two accepted types, so
                        // spItemTemp is null only for a version entry, and the cast then picks its
                        // parent document instead.
                        AutoAddMetadata(spItemTemp ?? ((SharePointVersionItem)spItem).ParentSharePointItem, spDocLibItem);
                    }
                    else
                    {
                        DeterminePathAndFilename(spDocLibItem, ref spCurrentLibraryItem, spDocLibItemTemp);
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                // Logged under a different exception category from PrepareDocumentForFolder, but
                // the same error number -1 and message are set.
                retVal = false;
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_DOCUMENTUMM, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
                returnErrorNumber = -1;
                returnErrorMessage = XPConstants.ERROR_INACCESSIBLEFILESYSTEMLOCATION_DESC;
                returnErrorDescription = exUnexpected.Message;
            }
            return retVal;
        }

        /// <summary>
        /// Tells whether an attachment named exportedFileNameTemp already exists on spDocLibItem,
        /// comparing names case-insensitively under the invariant culture, so "File.TXT" matches
        /// "file.txt". The loop stops at the first match. A null item, an item with no attachments
        /// or any exception all give false.
        /// </summary>
        private bool IsAttachmentExported(SharePointItem spDocLibItem, string exportedFileNameTemp)
        {
            bool isExported = false;
            Item spItem = null;
            try
            {
                if (spDocLibItem != null && spDocLibItem.GetContainer().GetAttachmentCollection().Count > 0)
                {
                    foreach (string containerItem in spDocLibItem.GetContainer().GetAttachmentCollection())
                    {
                        spItem = spDocLibItem.GetContainer().ReadAttachment(containerItem);
                        if (string.Equals(exportedFileNameTemp, spItem.GetFileName(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            isExported = true;
                            break;
                        }
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_DOCUMENTUMM, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
            }
            return isExported;
        }

        /// <summary>
        /// Uploads one attachment stream to spDocLibItem under a name that
        /// CheckAttachmentNameForCollision may change. A name flagged as already exported is
        /// skipped entirely: no upload, no change to counters or error fields, and no
        /// ResetCounters. Otherwise an empty response from the upload means success and a non-empty
        /// one is kept as error text.
        /// </summary>
        private void ExportAttachmentStream(Stream stmVersionRendition, SharePointItem spDocLibItem, string fileName)
        {
            byte[] buffRendition = null;
            string readXmlResponse = string.Empty;
            bool errorExSatisfied = false;
            bool isExportedDupe = false;
            try
            {
                fileName = CheckAttachmentNameForCollision(spDocLibItem, fileName, ref isExportedDupe);
                if (!isExportedDupe)
                {
                    errorExSatisfied = true;
                    // Streams shorter than int.MaxValue bytes go in one web service call when
                    // IsRomWSAccessible is set, and the length check keeps the cast to int below
                    // in range. Longer streams, or an inaccessible service, fall back to the
                    // container's RenderFileData, which takes the stream directly.
                    if (stmVersionRendition.Length < int.MaxValue && IsRomWSAccessible)
                    {
                        using (System.IO.BinaryReader objBinaryReader = new System.IO.BinaryReader(stmVersionRendition))
                        {
                            // ReadBytes reads from the stream's current position, so the stream
                            // has to arrive at its start for the whole attachment to be sent;
                            // disposing the reader also closes stmVersionRendition.
                            buffRendition = objBinaryReader.ReadBytes((int)stmVersionRendition.Length);
                            readXmlResponse = mySPDocumentLibraryWS.AddAttachment(spDocLibItem, fileName, buffRendition);
                            if (!string.IsNullOrEmpty(readXmlResponse))
                            {
                                // A non-empty reply is extended with the separator and the file
                                // name so the error text shows which attachment it belongs to.
                                readXmlResponse = string.Concat(readXmlResponse, Constants.MSG_SEP, fileName, XPConstants.READXML_SUCCESS);
                            }
                            buffRendition = null;
                        }
                    }
                    else
                    {
                        readXmlResponse = spDocLibItem.GetContainer().RenderFileData(fileName, stmVersionRendition);
                        if (!string.IsNullOrEmpty(readXmlResponse))
                        {
                            readXmlResponse = string.Concat(readXmlResponse, Constants.MSG_SEP, fileName, XPConstants.READXML_SUCCESS);
                        }
                    }
                    // On success currentStatus is built from sitem's library location,
                    // VERSION_LABEL_DEFAULT, the destination item's version and the file name
                    // joined together.
                    if (string.IsNullOrEmpty(readXmlResponse))
                    {
                        exportedAttachments++;
                        displayStatus += AttachmentSize;
                        returnErrorMessage = XPConstants.EXPORT_SUCCESS;
                        currentStatus = string.Concat(sitem.GetDocumentLibraryLocation(), XPConstants.VERSION_LABEL_DEFAULT, spDocLibItem.GetMajorAndMinorVersion(), Constants.PATH_SEPERATOR_STRING, fileName);
                    }
                    else
                    {
                        returnErrorNumber = -4;
                        returnErrorDescription = readXmlResponse;
                        currentStatus = spDocLibItem.GetDocumentLibraryLocation();
                        returnErrorMessage = XPConstants.EXPORT_FAILED;
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                returnErrorNumber = -4;
                returnErrorMessage = XPConstants.EXPORT_FAILED;
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_DOCUMENTUMM, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDPRIMARYDOCUMENT, exUnexpected.Message);
            }
            finally
            {
                // ResetCounters runs only when an upload was attempted, whether it succeeded,
                // failed or threw.
                if (errorExSatisfied)
                {
                    ResetCounters();
                }
            }
        }

        /// <summary>
        /// Exports the web part entries listed in fetchSPItemWebs, a semicolon-separated list whose
        /// entries may be folders or single files. For "dirA;;file1", the empty middle entry is
        /// skipped, dirA (if it is an existing directory) has its files exported by
        /// wepartFolderExport, and file1 goes to wepartFileExport. Error texts from all entries are
        /// gathered into one block, added to returnErrorDescription and logged once.
        /// </summary>
        private void ExportWebParts(SharePointItem spCurrentLibraryItem)
        {
            FileInfo fetchSPExportWebParts = null;
            DirectoryInfo fetchSPExportFolders = null;
            StringBuilder strErrorFolders = new StringBuilder();
            string strError = "";
            string retStrError = string.Empty;

            try
            {
                // If sitem has no attachments nothing is exported and error -10 with
                // SPEXPORT_WEBPARTS_SITEID_INVALID is reported; an unexpected exception gives -800
                // instead.
                if (sitem.HasAttachments())
                {
                    currentItem.EnsureItemLoaded();
                    if (!string.IsNullOrEmpty(fetchSPItemWebs))
                    {
                        foreach (string webpartFolderItem in fetchSPItemWebs.Split(';'))
                        {
                            if (!string.IsNullOrEmpty(webpartFolderItem))
                            {
                                fetchSPExportFolders = new DirectoryInfo(webpartFolderItem);
                                // Any entry that is not an existing directory, including a path
                                // that does not exist at all, is handed on as a file;
                                // wepartFileExport reports it as an invalid file if no such file
                                // exists either.
                                if (fetchSPExportFolders != null && fetchSPExportFolders.Exists)
                                {
                                    wepartFolderExport(spCurrentLibraryItem, fetchSPExportFolders.FullName, out strError);
                                    if (!string.IsNullOrEmpty(strError))
                                    {
                                        strErrorFolders.AppendLine(strError);
                                    }
                                }
                                else
                                {
                                    fetchSPExportWebParts = new FileInfo(webpartFolderItem);
                                    retStrError = wepartFileExport(spCurrentLibraryItem, fetchSPExportWebParts);
                                    if (!string.IsNullOrEmpty(retStrError))
                                    {
                                        strErrorFolders.AppendLine(retStrError);
                                    }
                                }
                            }
                        }
                        if (strErrorFolders.Length > 0)
                        {
                            // The new block and the existing returnErrorDescription are both
                            // passed to AppendErrorMessageContextually, and its result replaces
                            // the description.
                            returnErrorDescription = AppendErrorMessageContextually(returnErrorDescription, string.Concat(XPConstants.EXPORT_ERROR_WEBPARTS_FOLDER, strErrorFolders.ToString()));
                            WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, returnErrorDescription);
                        }
                    }
                }
                else
                {
                    returnErrorMessage = XPConstants.SPEXPORT_WEBPARTS_SITEID_INVALID;
                    returnErrorNumber = -10;
                }
            }
            catch (Exception exUnexpected)
            {
                returnErrorNumber = -800;
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, exUnexpected.Message);
            }
            finally
            {
                fetchSPExportWebParts = null;
                fetchSPExportFolders = null;
            }
        }

        /// <summary>
        /// Uploads one local file as an attachment of spCurrentLibraryItem and returns its error
        /// text, an empty string meaning success. The upload route matches ExportAttachmentStream:
        /// one web service call with the whole file as bytes when it is under int.MaxValue bytes
        /// and IsRomWSAccessible is set, otherwise the container's RenderFileData with the open
        /// file stream. A missing file yields SPEXPORT_WEBPARTS_NO_INVALID_FILE plus its name, and
        /// an exception yields SPEXPORT_WEBPARTS_ERROR_JOINING plus the name and message.
        /// </summary>
        private string wepartFileExport(SharePointItem spCurrentLibraryItem, FileInfo webPartFolderInfo)
        {
            FileStream fsWebPartItem = null;
            string strRetErrorFileNames = string.Empty;
            string localFileName = webPartFolderInfo.Name;
            byte[] buffWebPartItem = null;
            bool errorExSatisfied = false;
            bool isExportedDupe = false;
            try
            {
                // When the name collides with an attachment already exported, isExportedDupe is
                // set and the whole upload block is skipped, together with ResetCounters.
                localFileName = CheckAttachmentNameForCollision(spCurrentLibraryItem, localFileName, ref isExportedDupe);
                if (!isExportedDupe)
                {
                    errorExSatisfied = true;
                    if (webPartFolderInfo != null && webPartFolderInfo.Exists)
                    {
                        // The file is opened read-only with FileShare.Read, so other processes can
                        // still read it while it is uploaded.
                        using (fsWebPartItem = System.IO.File.Open(webPartFolderInfo.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read))
                        {
                            exportingFileName = webPartFolderInfo.FullName;
                            exportedFileNameTemp = string.Empty;

                            if (fsWebPartItem.Length < int.MaxValue && IsRomWSAccessible)
                            {
                                using (System.IO.BinaryReader binaryReader = new System.IO.BinaryReader(fsWebPartItem))
                                {
                                    buffWebPartItem = binaryReader.ReadBytes((int)fsWebPartItem.Length);
                                    strRetErrorFileNames = mySPDocumentLibraryWS.AddAttachment(spCurrentLibraryItem, localFileName, buffWebPartItem);
                                    if (!string.IsNullOrEmpty(strRetErrorFileNames))
                                    {
                                        strRetErrorFileNames = string.Concat(strRetErrorFileNames, Constants.MSG_SEP, webPartFolderInfo.Name, XPConstants.READXML_SUCCESS);
                                    }
                                    buffWebPartItem = null;
                                }
                            }
                            else
                            {
                                strRetErrorFileNames = spCurrentLibraryItem.GetContainer().RenderFileData(localFileName, fsWebPartItem);
                                if (!string.IsNullOrEmpty(strRetErrorFileNames))
                                {
                                    strRetErrorFileNames = string.Concat(strRetErrorFileNames, Constants.MSG_SEP, localFileName, XPConstants.READXML_SUCCESS);
                                }
                            }
                        }
                        // Any error text is logged with the file path and library location, then
                        // returned so callers can gather it.
                        if (!string.IsNullOrEmpty(strRetErrorFileNames))
                        {
                            WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, strRetErrorFileNames, webPartFolderInfo.FullName, spCurrentLibraryItem.GetDocumentLibraryLocation());
                        }
                    }
                    else
                    {
                        strRetErrorFileNames = string.Concat(XPConstants.SPEXPORT_WEBPARTS_NO_INVALID_FILE, Path.GetFileName(webPartFolderInfo.FullName), Constants.MSG_COLON);
                        WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, XPConstants.SPEXPORT_WEBPARTS_SITEID_INVALID_FILE, webPartFolderInfo.FullName, spCurrentLibraryItem.GetDocumentLibraryLocation());
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                strRetErrorFileNames = string.Concat(XPConstants.SPEXPORT_WEBPARTS_ERROR_JOINING, Path.GetFileName(webPartFolderInfo.FullName), Constants.MSG_COLON, exUnexpected.Message, Constants.MSG_SEP);
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, exUnexpected.Message, webPartFolderInfo.FullName, spCurrentLibraryItem.GetDocumentLibraryLocation());
            }
            finally
            {
                if (fsWebPartItem != null)
                {
                    fsWebPartItem.Dispose();
                    fsWebPartItem.Close();
                    fsWebPartItem = null;
                }
                // This outcome block sits in finally so the status fields are updated even after
                // an exception; an empty error string counts the file as exported and adds
                // AttachmentSize to displayStatus.
                if (string.IsNullOrEmpty(strRetErrorFileNames))
                {
                    exportedAttachments++;
                    displayStatus += AttachmentSize;
                    currentStatus = string.Concat(sitem.GetDocumentLibraryLocation(), XPConstants.VERSION_LABEL_DEFAULT, spCurrentLibraryItem.GetMajorAndMinorVersion(), Constants.PATH_SEPERATOR_STRING, localFileName);
                    returnErrorMessage = XPConstants.EXPORT_SUCCESS;
                }
                else
                {
                    returnErrorDescription = strRetErrorFileNames;
                    currentStatus = spCurrentLibraryItem.GetDocumentLibraryLocation();
                    returnErrorMessage = XPConstants.EXPORT_FAILED;
                }
                if (errorExSatisfied)
                {
                    ResetCounters();
                }
            }
            webPartFolderInfo = null;
            return strRetErrorFileNames;
        }

        /// <summary>
        /// Exports every file directly inside spWebPartLocation through wepartFileExport;
        /// subfolders are not searched, since Directory.GetFiles with only a path lists top-level
        /// files. The per-file error texts are joined one per line into webPartFolderReturnValue,
        /// which stays empty when every file succeeded. An empty folder reports
        /// EXPORT_FILES_NOT_FOUND and an exception reports its message.
        /// </summary>
        private void wepartFolderExport(SharePointItem spCurrentLibraryItem, string spWebPartLocation, out string webPartFolderReturnValue)
        {
            string[] webPartFileNameCollection = null;
            string readXmlResponse = string.Empty;
            string moveLocalFileName = string.Empty;
            // The out parameter is assigned before the try, so it has a value on every path,
            // including an early exception.
            webPartFolderReturnValue = string.Empty;
            FileInfo fetchWebPartFileInfo = null;
            StringBuilder strRetErrorFileNames = new StringBuilder();
            try
            {
                webPartFileNameCollection = Directory.GetFiles(spWebPartLocation);
                if (webPartFileNameCollection != null && webPartFileNameCollection.Length > 0)
                {
                    foreach (string webPartFolderFile in webPartFileNameCollection)
                    {
                        fetchWebPartFileInfo = new FileInfo(webPartFolderFile);
                        moveLocalFileName = fetchWebPartFileInfo.Name;
                        exportingFileName = fetchWebPartFileInfo.FullName;
                        exportedFileNameTemp = string.Empty;
                        // Each file updates the shared counters and status fields itself; the
                        // finally block below then applies a folder-level result on top of them.
                        readXmlResponse = wepartFileExport(spCurrentLibraryItem, fetchWebPartFileInfo);
                        if (!string.IsNullOrEmpty(readXmlResponse))
                        {
                            strRetErrorFileNames.AppendLine(readXmlResponse);
                        }
                    }
                    webPartFolderReturnValue = strRetErrorFileNames.ToString();
                }
                else
                {
                    webPartFolderReturnValue = XPConstants.EXPORT_FILES_NOT_FOUND;
                    WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, XPConstants.EXPORT_FILES_NOT_FOUND, spWebPartLocation, spCurrentLibraryItem.GetDocumentLibraryLocation());
                }
            }
            catch (Exception exUnexpected)
            {
                webPartFolderReturnValue = exUnexpected.Message;
                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDWEBPARTSITEM, exUnexpected.Message);
            }
            finally
            {
                // For a fully successful folder, currentStatus names the last file processed and
                // the counters are incremented once more for the folder as a whole; ResetCounters
                // runs on every path.
                if (string.IsNullOrEmpty(webPartFolderReturnValue))
                {
                    exportedAttachments++;
                    displayStatus += AttachmentSize;
                    currentStatus = string.Concat(sitem.GetDocumentLibraryLocation(), XPConstants.VERSION_LABEL_DEFAULT, spCurrentLibraryItem.GetMajorAndMinorVersion(), Constants.PATH_SEPERATOR_STRING, moveLocalFileName);
                    returnErrorMessage = XPConstants.EXPORT_SUCCESS;
                }
                else
                {
                    returnErrorDescription = webPartFolderReturnValue;
                    currentStatus = spCurrentLibraryItem.GetDocumentLibraryLocation();
                    returnErrorMessage = XPConstants.EXPORT_FAILED;
                }
                ResetCounters();
            }
        }
        /// <summary>
        /// Reads each attachment of spCurrentLibraryItem through ReadExportWebPartsEntity and
        /// gathers the ones that report a problem. The timestamp, version label and current status
        /// are set first, so they are in place even when nothing is read. A non-empty return from
        /// ReadExportWebPartsEntity is treated as error text and wrapped with the three
        /// ERROR_DESCRIPTION_UNREAD_ATTACHMENTS pieces around the attachment name.
        /// </summary>
        private void ReadWebPartAttachments(SharePointItem spCurrentLibraryItem)
        {
            string spItemErrorNames = string.Empty;
            ReadOnlyCollection<string> spItemList = null;
            StringBuilder strErrorFolders = new StringBuilder();

            try
            {
                instanttimeStamp = System.DateTime.Now;
                // Replaces the previous document's version label held in the shared field with
                // SPITEM_WEBPARTS for this step.
                spItemVersion = XPConstants.SPITEM_WEBPARTS;
                currentStatus = spCurrentLibraryItem.GetDocumentLibraryLocation();

                if (sitem.HasAttachments())
                {
                    spCurrentLibraryItem.EnsureItemLoaded();
                    spItemList = spCurrentLibraryItem.GetContainer().GetAttachmentCollection();
                    if (spItemList.Count > 0)
                    {
                        foreach (string spItemAttachment in spItemList)
                        {
                            try
                            {
                                // Empty names are skipped, and the others are trimmed before being
                                // read.
                                if (!string.IsNullOrEmpty(spItemAttachment))
                                {
                                    spItemErrorNames = spCurrentLibraryItem.GetContainer().ReadExportWebPartsEntity(spItemAttachment.Trim());
                                    if (!string.IsNullOrEmpty(spItemErrorNames))
                                    {
                                        strErrorFolders.AppendLine(string.Concat(XPConstants.ERROR_DESCRIPTION_UNREAD_ATTACHMENTS_1, spItemAttachment, XPConstants.ERROR_DESCRIPTION_UNREAD_ATTACHMENTS_2, spItemErrorNames, XPConstants.ERROR_DESCRIPTION_UNREAD_ATTACHMENTS_3));
                                    }
                                }
                            }
                            catch (Exception exInner)
                            {
                                // An exception for one attachment is only logged; it is not added
                                // to the gathered errors, so it does not change the final message.
                                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDOTHERSITEM, XPConstants.ERROR_DESCRIPTION_READING_WEBPART_FOLDER, exInner.Message);
                            }
                        }
                    }
                }
            }
            catch (Exception exUnexpected)
            {
                // An outer failure, such as failing to load the item or its attachment list, is
                // gathered like a per-attachment error so the finally block reports it.
                strErrorFolders.AppendLine(string.Concat(exUnexpected.Message, Constants.MSG_SEP));

                WriteToLog(XPConstants.EXPORTER_EXCEPTION_IN_SHAREPOINT, XPConstants.EXPORTLOG_EXPORTINGPROCESS_ADDOTHERSITEM, exUnexpected.Message);
            }
            finally
            {
                // Any gathered text sets ERROR_DESCRIPTION_UNSUPPORTED_FILE_TYPE and appends the
                // details to returnErrorDescription; with nothing gathered, including when every
                // attachment was read without error, returnErrorMessage becomes
                // WEBPARTS_NOT_FOUND.
                if (strErrorFolders.Length > 0)
                {
                    returnErrorMessage = XPConstants.ERROR_DESCRIPTION_UNSUPPORTED_FILE_TYPE;
                    returnErrorDescription = AppendErrorMessageContextually(returnErrorDescription, string.Concat(XPConstants.ERROR_DESCRIPTION_ERROR_IN_EXPORT, strErrorFolders.ToString()));
                }
                else
                {
                    returnErrorMessage = XPConstants.WEBPARTS_NOT_FOUND;
                }
            }
        }

        #endregion
    }
}
