/*
 * Writes list-item attachments and version files to disk and builds the file and folder names they
 * are saved under. CopyAttachments walks one item's attachments and picks a target path for each.
 * The path may sit in a sub-folder named from a field value by ConstructFileName, and may use a
 * template name from GetAlternateFileName when the target exists and masking is on. It then hands
 * each attachment to SavetoDisk. SavetoDisk serializes the source object through a BinaryWriter
 * into a new or truncated file, or into a supplied stream, and records the outcome in instance
 * fields (saveFileResultCode, saveFileResultMessage, errorMessage, size and the file counters)
 * that CopyAttachments reads after each call. The other name builders replace XMLConstants
 * placeholder tokens in configured templates with list titles, dates, versions and user names, and
 * swap out characters that paths cannot hold.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX;
using System.IO;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.SPListX.Reporting.Model;
using Pelvera.SPListX.Utilities;
using Pelvera.SPListX.Exporting.BLL;

namespace Pelvera.SPListX.Exporting
{
    /// <summary>
    /// Every method in this part is private and shares progress with the rest of the exporter
    /// through instance fields as well as return values, so the order in which they set and read
    /// those fields matters.
    /// </summary>
    public class ListExporter:u, __na963f81adc3205f5338c655e.C0mct,IMetadataTracker
    {   
        /// <summary>
        /// Saves every attachment of one item under folderPath. It returns the saved paths joined
        /// with ADD_NEW_LINE and adds one to copiedFilesCount for each successful save. A failure
        /// on one attachment is logged and the loop moves on to the next, and an exception outside
        /// the loop is logged and returns whatever was collected so far.
        /// </summary>
        private string CopyAttachments(SPListXExportedItem exportedItem, string folderPath,ref int copiedFilesCount)
        {
            string copiedFiles = string.Empty;
            bool success = false;
            bool isFileExists = false;
            CopyFilesProperties copyFileProperties = null;
            // Both dates start as the current time and are replaced by the item's own dates only
            // when it has attachments.
            DateTime createdDate = DateTime.Now;
            DateTime modifiedDate = DateTime.Now;
            // Reset on every call so that totalAttachmentSize sums only this item's saved
            // attachments, counted in raw SIZE bytes rather than megabytes.
            totalAttachmentSize = 0;
            try
            {
                // An item with no attachment collection, or an empty one, takes the else branch
                // below instead of the copy loop.
                if (exportedItem.FileAttachments != null && exportedItem.FileAttachments.GetAttachments().Count > 0)
                {
                    createdDate = exportedItem.CreatedByDateTime;
                    modifiedDate = exportedItem.ModifiedByDateTime;

                    // For a list whose base template is 108, discussionItemLevel is set back to 0
                    // before its attachments are copied.
                    if (exportedItem.GetList().GetBaseTemplate() == 108)
                    {
                        discussionItemLevel = 0;
                    }
                    // The base folder must exist before the optional attachment sub-folder is
                    // created beneath it.
                    if (!ioManager.DirectoryService.DirectoryExists(folderPath))
                    {
                        ioManager.DirectoryService.CreateDirectory(folderPath);
                    }
                    string attachmentFolderPath = string.Empty;
                    // When an attachment folder field is configured, this item's value of that
                    // field names a sub-folder. Each item's attachments therefore go into their
                    // own folder, or into DEFAULT_ATTACHMENT_FOLDER_NAME when the value is blank.
                    if (!string.IsNullOrEmpty(attachmentFolderName.Trim()))
                    {
                        attachmentFolderPath = ConstructFileName(exportedItem.ItemDataValues, attachmentFolderName.Trim());
                        folderPath = folderPath+ IOHelper.DirectorySeparator + attachmentFolderPath;
                        if (!ioManager.DirectoryService.DirectoryExists(folderPath))
                        {
                            ioManager.DirectoryService.CreateDirectory(folderPath);
                        }
                    }

                    // Each key selects one CopyFilesProperties holding the source URL, file name
                    // and data values of a single attachment.
                    foreach (string key in exportedItem.FileAttachments.GetAttachments())
                    {
                        try
                        {
                            // Cleared for every attachment so that the finally block and the
                            // copied-files list reflect only this attachment's outcome.
                            success = false;
                            copyFileProperties = exportedItem.FileAttachments.GetAttachment(key);
                            attachmentName = copyFileProperties.SourceURL;
                            // SIZE is stored in bytes and converted to megabytes here. totalSize
                            // is increased before the save is attempted, so it counts the
                            // attachment whether or not the write succeeds.
                            size = ConvertToMegaBytes(Convert.ToInt64(copyFileProperties.ItemDataValues[XMLConstants.SIZE]));
                            lastSize = size.ToString();
                            totalSize += size;
                            attachmentSize = size;
                            string filePath = Path.Combine(folderPath, copyFileProperties.FileName);
                            // Masking applies only when a file with this name is already there and
                            // FileMaskingOption is on. Otherwise the attachment keeps its own
                            // name, and the overwrite check below decides what happens.
                            if (ioManager.FileService.FileExists(filePath) && exportOptions.FileOptions.FileMaskingOption)
                            {
                                string alternateFilename = GetAlternateFileName(exportedItem, filePath);
                                int extensionIndex = copyFileProperties.FileName.LastIndexOf(".");
                                // The name is split at the last dot. For example, "report.v2.pdf"
                                // gives name "report.v2" and extension ".pdf", and a name without
                                // a dot gives an empty extension.
                                string name = extensionIndex >= 0 ? copyFileProperties.FileName.Remove(extensionIndex) : copyFileProperties.FileName;
                                string ext = copyFileProperties.FileName.Replace(name, "");
                                // GetAlternateFileName returns only the name part, so the original
                                // extension is added back here.
                                filePath = Path.Combine(folderPath, alternateFilename + ext);

                            }

                            attachmentPath = filePath;
                            // fileTypeSize grows by the raw item size from GetItemSize before the
                            // save is attempted.
                            fileTypeSize += (ulong)copyFileProperties.GetItemSize();
                            // The file is written when nothing is at the target or when
                            // overwriting is allowed. Otherwise nothing is written and the outcome
                            // is recorded as code 2 with FILE_ALREADY_EXISTS.
                            if (!ioManager.FileService.FileExists(filePath) || exportOptions.FileOptions.FileOverWriteOption)
                            {
                                // Passing a null stream makes SavetoDisk create or truncate the
                                // file at filePath itself.
                                success = SavetoDisk(filePath, copyFileProperties, createdDate, modifiedDate, null);
                                isFileExists = true;
                                if (success)
                                {
                                    // When more than one version is kept, the size figures are
                                    // added again after a successful save. In that mode, outside
                                    // job mode 1, SavetoDisk has already replaced size with the
                                    // measured length of the written stream.
                                    if ((int)exportOptions.Scope.SpecifiedVersions.MaximumVersions > 1)
                                    {
                                        lastSize = size.ToString();
                                        totalSize += size;
                                        attachmentSize = size;
                                        fileTypeSize += (ulong)size;
                                    }
                                    // SavetoDisk may have rewritten SIZE with the written stream
                                    // length, so this total then uses the measured byte count
                                    // rather than the listed one.
                                    totalAttachmentSize += Convert.ToInt64(copyFileProperties.ItemDataValues[XMLConstants.SIZE]);

                                }
                            }
                            else
                            {
                                // Code 2 is used only here. SavetoDisk uses 1 for a created file,
                                // 3 for an overwrite and negative values for failures.
                                saveFileResult = false;
                                saveFileResultCode = 2;
                                saveFileResultMessage = XMLConstants.FILE_ALREADY_EXISTS;
                            }
                            if (success)
                            {
                                // Each saved path ends with ADD_NEW_LINE, so the result for two
                                // files is "path1" + ADD_NEW_LINE + "path2" + ADD_NEW_LINE.
                                copiedFiles = copiedFiles + filePath + XMLConstants.ADD_NEW_LINE;
                                copiedFilesCount = copiedFilesCount + 1;
                            }

                        }
                        catch (Exception exc)
                        {
                            // A failure here stops only this attachment, and the finally block
                            // still updates sizes and logs its status.
                            LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, PublicConstants.GetErrorText(), exc.Message);
                        }
                        finally
                        {
                            // Runs for every attachment whatever happened. When a save was
                            // attempted and did not succeed, the status is logged with flags
                            // 0,0,0,0; every other case is logged with 0,0,1,1. isFileExists is
                            // never cleared inside the loop, so it stays true after the first save
                            // attempt of the call.
                            UpdateAttachmentSize();
                            if (isFileExists && !success)
                            {
                                LogFileStatus(attachmentName, attachmentPath, 0, 0, 0, 0);
                            }
                            else
                            {
                                LogFileStatus(attachmentName, attachmentPath, 0, 0, 1, 1);
                            }
                        }

                    }
                }
                else
                {
                    // With no attachments, a status entry is written only when no metadata file is
                    // requested. That entry carries DO_NOT_HAVE_ATTACHMENTS_FOR_THIS_ITEM and
                    // flags 1,1,0,0.
                    if (!exportOptions.Metadata.CreateMetadataFile)
                    {
                        saveFileResultMessage = XMLConstants.DO_NOT_HAVE_ATTACHMENTS_FOR_THIS_ITEM;
                        UpdateAttachmentSize();
                        LogFileStatus(attachmentName, attachmentPath, 1, 1, 0, 0);
                    }
                }
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, PublicConstants.GetErrorText(), exc.Message);
            }

            // An empty string means nothing was saved for this item.
            return copiedFiles;
        }
        /// <summary>
        /// Fills the AlternateFileName template for a list-item attachment. Tokens are replaced one
        /// after another, so a value inserted early can still be matched by a later token. With no
        /// template the result is an empty string, and on an exception the partly filled string
        /// built so far is returned.
        /// </summary>
        private string GetAlternateFileName(SPListXExportedItem exportedItem, string filePath)
        {
            string alternateFilename = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(exportOptions.FileOptions.AlternateFileName))
                {
                    alternateFilename = exportOptions.FileOptions.AlternateFileName;
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME, exportedItem.GetList().GetTitle());
                    // ATTACHMENT_NAME takes the list title and ATTACHMENT_LIST_NAME takes the
                    // title of the item's parent.
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_LIST_NAME, exportedItem.GetParent().GetTitle());
                    // The current time is used, so two names built at different moments from the
                    // same template differ.
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_DATE_AND_TIME, DateTime.Now.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_WEB_NAME, exportOptions.GetWebName());
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_VERSION_NAME, exportedItem.GetVersion().ToString());
                    // For list items, the created and modified dates use SORTABLE_DT_FORMAT, while
                    // the document overload uses DEFAULT_DATETIME_FORMAT.
                    alternateFilename = alternateFilename.Replace(XMLConstants.MODIFIED_DATE, exportedItem.ModifiedByDateTime.ToString(XMLConstants.SORTABLE_DT_FORMAT));
                    alternateFilename = alternateFilename.Replace(XMLConstants.CREATED_DATE, exportedItem.CreatedByDateTime.ToString(XMLConstants.SORTABLE_DT_FORMAT));
                    // The name without extension comes from filePath, which is the path that
                    // already exists, so the masked name can keep the original base name.
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(filePath));
                    // The token is first turned into SEQUENCE_NUMBER_IN_STRING, and numbers are
                    // then tried from 1 upward until the path built with
                    // ALTERNATE_FILE_PATH_FORMAT and the original extension does not exist. With
                    // files for 1 and 2 already present, the loop stops at 3. There is no upper
                    // limit on the search.
                    if (alternateFilename.Contains(XMLConstants.SEQUENCE_NUMBER))
                    {
                        int num = 1;
                        alternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER, XMLConstants.SEQUENCE_NUMBER_IN_STRING);
                        string newAlternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER_IN_STRING, num.ToString());
                        string newFilePath = String.Format(XMLConstants.ALTERNATE_FILE_PATH_FORMAT, Path.GetDirectoryName(filePath), newAlternateFilename, Path.GetExtension(filePath));
                        while (ioManager.FileService.FileExists(newFilePath))
                        {
                            num++;
                            newAlternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER_IN_STRING,
                                                                             num.ToString());
                            newFilePath = String.Format(XMLConstants.ALTERNATE_FILE_PATH_FORMAT,Path.GetDirectoryName(filePath), newAlternateFilename, Path.GetExtension(filePath));
                        }
                        // Only the name with its number is returned, without folder or extension.
                        alternateFilename = newAlternateFilename;
                    }
                }

            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_DE_EXP_ON_ATTACH_METADATA_FILE, exc.Message);
            }

            return alternateFilename;
        }
        private string ReplaceTiltleWithDisPlayName(string fieldName)
        {
            string alternateFilename = "";
            try
            {
                if (fieldName.Contains(XMLConstants.ADMIN))
                {
                    string[] parts = fieldName.Split('@');
                    parts[1] = parts[1].Substring(0, parts[1].LastIndexOf('.'));
                    alternateFilename = string.Format("{0} {1}", parts[1], parts[0]);
                }
                else
                {
                    alternateFilename = fieldName;
                }
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_RESOLVING_USER_NAME, exc.Message);
            }
            return ReplaceInvalidCharInPath(alternateFilename);
        }
        /// <summary>
        /// Fills the VersionFileName template for a document or version file. The base name comes
        /// from the version when one is given and its data carries ORIGINAL_FILE, and otherwise
        /// from the item. In each case ORIGINAL_FILE_URL is used when ORIGINAL_FILE equals TRUE,
        /// and the file URL is used when it does not. With no template the result is an empty
        /// string.
        /// </summary>
        private string GetVersionAlternateFileName(CopyFilesProperties exportedItem, SPListXExportedVersion exportedVersion)
        {
            string alternateFilename = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(exportOptions.FileOptions.VersionFileName))
                {
                    alternateFilename = exportOptions.FileOptions.VersionFileName;
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME, exportedItem.GetList().GetTitle());
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_DATE_AND_TIME, DateTime.Now.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    // A version that lacks the ORIGINAL_FILE entry falls through to the item's own
                    // data, not to the version's file URL.
                    if (exportedVersion != null && exportedVersion.GetItem().GetXmlData()[XMLConstants.ORIGINAL_FILE] != null)
                    {
                        if (exportedVersion.GetItem().GetXmlData()[XMLConstants.ORIGINAL_FILE].ToString().Equals(XMLConstants.TRUE))
                        {
                            alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(exportedVersion.GetItem().GetXmlData()[XMLConstants.ORIGINAL_FILE_URL].ToString()));
                        }
                        else
                        {
                            alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(exportedVersion.GetItem().GetFileUrl()));
                        }
                    }
                    else if (exportedItem.GetXmlData()[XMLConstants.ORIGINAL_FILE] != null && exportedItem.GetXmlData()[XMLConstants.ORIGINAL_FILE].ToString().Equals(XMLConstants.TRUE))
                    {
                        alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(exportedItem.GetXmlData()[XMLConstants.ORIGINAL_FILE_URL].ToString()));
                    }
                    else
                    {
                        alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(exportedItem.GetFileUrl()));
                    }

                    // The version token takes the item's version when no version object is given,
                    // and that version's own number when one is.
                    if (exportedVersion == null)
                    {
                        alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_VERSION_NAME, exportedItem.GetVersion().ToString());
                    }
                    else
                    {
                        alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_VERSION_NAME, exportedVersion.GetItemVersion().ToString());
                    }
                }

            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_DE_EXP_ON_ATTACH_METADATA_FILE, exc.Message);
            }

            return alternateFilename;
        }
        /// <summary>
        /// Turns a field display name into a text value for a folder or file name. The display name
        /// is matched case-insensitively against SelectedFields to get the internal name, and the
        /// item's value is read by that name or its encoded form. Numbers are formatted, and
        /// path-invalid characters are replaced with '-' when the name fails PathHelper's check. An
        /// empty fieldName gives an empty string, and a missing or blank value gives
        /// DEFAULT_ATTACHMENT_FOLDER_NAME.
        /// </summary>
        private string ConstructFileName(Hashtable itemDataValues, string fieldName)
        {
            string fileName = string.Empty;
            string fieldType = string.Empty;
            string decimals = XMLConstants.DEFAULT_DECIMAL_PLACES;
            try
            {
                if (!string.IsNullOrEmpty(fieldName))
                {
                    SPListXField selectedField = null;
                    // The first matching field wins. When none matches, fieldName is used as given
                    // and selectedField stays null, so no number formatting happens later.
                    foreach (SPListXField field in SPListXExporter.Instance.SelectedFields)
                    {
                        if (string.Equals(field.DisplayName, fieldName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            selectedField = field;
                            fieldName = selectedField.InternalName;
                            break;
                        }
                    }
                    // The raw name is tried first and then its encoded form from
                    // FieldNameHelper.EncodeFieldName. When neither is present, the miss is logged
                    // and the blank-value default below takes over.
                    if (itemDataValues.ContainsKey(fieldName))
                    {
                        fileName = itemDataValues[fieldName] == null ? "" : itemDataValues[fieldName].ToString();
                    }
                    else if (itemDataValues.ContainsKey(FieldNameHelper.EncodeFieldName(fieldName)))
                    {
                        fileName = itemDataValues[FieldNameHelper.EncodeFieldName(fieldName)] == null ? "" : itemDataValues[FieldNameHelper.EncodeFieldName(fieldName)].ToString();
                    }
                    else
                    {
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_CONSTRUCTING_FILE_NAME, XMLConstants.FIELD_NOT_FOUND, fieldName);
                    }

                    // This branch also covers the not-found case, because fileName is still empty
                    // then, as well as values that are only whitespace.
                    if (string.IsNullOrEmpty(fileName.Trim()))
                    {
                        fileName = XMLConstants.DEFAULT_ATTACHMENT_FOLDER_NAME;
                    }
                    else
                    {
                        try
                        {
                            if (selectedField != null)
                            {
                                fieldName = selectedField.InternalName;
                                fieldType = selectedField.FieldType;
                                // Formatting applies to Number and Currency fields and to
                                // Calculated fields whose result type is Number, and only when the
                                // field was found among SelectedFields.
                                if (string.Equals(fieldType, XMLConstants.FIELD_TYPE_NUMBER, StringComparison.InvariantCultureIgnoreCase)
                                    || string.Equals(fieldType, XMLConstants.FIELD_TYPE_CURRENCY, StringComparison.InvariantCultureIgnoreCase)
                                    || (string.Equals(fieldType, XMLConstants.FIELD_TYPE_CALCULATED, StringComparison.InvariantCultureIgnoreCase) && string.Equals(selectedField.ResultType, XMLConstants.FIELD_TYPE_NUMBER, StringComparison.InvariantCultureIgnoreCase)))
                                {
                                    // A percentage field stores a fraction, which is multiplied by
                                    // 100. For example, "0.25" becomes 25 before PERCENTAGE_FORMAT
                                    // is applied. An unparsable value counts as 0.
                                    if (selectedField.IsPercentage)
                                    {
                                        double percentage = 0;
                                        double.TryParse(fileName, out percentage);
                                        percentage *= 100;
                                        fileName = string.Format(XMLConstants.PERCENTAGE_FORMAT, percentage.ToString());
                                    }
                                    else
                                    {
                                        // The field's Decimals schema attribute, when present,
                                        // overrides DEFAULT_DECIMAL_PLACES.
                                        if (selectedField.SchemaXml.Attributes[XMLConstants.DECIMALS_ATTRIBUTE] != null)
                                        {
                                            decimals = selectedField.SchemaXml.Attributes[XMLConstants.DECIMALS_ATTRIBUTE].Value;
                                        }
                                        int decimalPlaces = -1;
                                        double value = -1;
                                        if (double.TryParse(fileName, out value))
                                        {
                                            // A parsable decimal count rounds the value, so
                                            // "3.14159" with 2 gives "3.14". An unparsable count,
                                            // or -1, truncates to an int instead, so "3.9" gives
                                            // "3". Math.Round rejects counts below 0 or above 15,
                                            // and that exception reaches the enclosing catch,
                                            // which keeps the unformatted text.
                                            if (int.TryParse(decimals.Trim(), out decimalPlaces) && decimalPlaces != -1)
                                            {
                                                fileName = Math.Round(value, decimalPlaces).ToString();
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    int intValue = (int)value;
                                                    fileName = intValue.ToString();
                                                }
                                                catch (Exception exc)
                                                {
                                                    LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_CONVERTING_NUMBER, exc.Message);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception exc)
                        {
                            LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_FORMATTING_FIELD_VALUE, exc.Message);
                        }
                    }

                    // These characters are replaced with '-' only when PathHelper.IsValidFileName
                    // rejects the trimmed name, whereas ReplaceInvalidCharInPath always replaces
                    // its set with '_'.
                    char[] invalidChars = new char[] { '/', '\\', ':', '*', '?', '"', '<', '>', '|' };
                    if (!PathHelper.IsValidFileName(fileName.Trim()))
                    {
                        foreach (char invalidChar in invalidChars)
                        {
                            fileName = fileName.Replace(invalidChar, '-');
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_CONSTRUCTING_FILE_NAME, exc.Message);
            }
            return fileName;
        }
        /// <summary>
        /// Fills the AlternateFileName template for a library document. This overload supports more
        /// tokens than the list-item one: a new GUID, the creator and editor display names, file
        /// type, item ID, version and folder name. With no template the result is an empty string.
        /// On an exception, such as a missing FILE_TYPE or VERSION entry in the item data, the
        /// partly filled string is returned.
        /// </summary>
        private string GetAlternateFileName(SPListXExportedDocument exportedItem, string filePath)
        {
            string alternateFilename = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(exportOptions.FileOptions.AlternateFileName))
                {
                    alternateFilename = exportOptions.FileOptions.AlternateFileName;
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME, exportedItem.GetList().GetTitle());
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_DATE_AND_TIME, DateTime.Now.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_WEB_NAME, exportOptions.GetWebName());
                    alternateFilename = alternateFilename.Replace(XMLConstants.CREATED_DATE, exportedItem.CreatedByDateTime.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    alternateFilename = alternateFilename.Replace(XMLConstants.MODIFIED_DATE, exportedItem.ModifiedByDateTime.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    // A fresh GUID is generated on every call, so a template using it never
                    // repeats a name.
                    alternateFilename = alternateFilename.Replace(XMLConstants.GUID, Guid.NewGuid().ToString(XMLConstants.GUID_FORMAT));
                    // User names go through ReplaceTiltleWithDisPlayName, so they arrive reordered
                    // when they match its pattern and always with path-invalid characters replaced
                    // by '_'.
                    alternateFilename = alternateFilename.Replace(XMLConstants.CREATED_BY, ReplaceTiltleWithDisPlayName(exportedItem.CreatedBy));
                    alternateFilename = alternateFilename.Replace(XMLConstants.MODIFIED_BY, ReplaceTiltleWithDisPlayName(exportedItem.ModifiedBy));
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_FILE_TYPE, exportedItem.GetXmlData()[XMLConstants.FILE_TYPE].ToString());
                    alternateFilename = alternateFilename.Replace(XMLConstants.ID, exportedItem.GetItemID().ToString());
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_NAME_WITH_NO_EXTENSION, Path.GetFileNameWithoutExtension(filePath));
                    alternateFilename = alternateFilename.Replace(XMLConstants.ATTACHMENT_VERSION_NAME, exportedItem.GetXmlData()[XMLConstants.VERSION].ToString());
                    // The folder token takes the part of the item URL's directory that follows the
                    // last BACK_SLASH, which is only the innermost folder.
                    if (alternateFilename.Contains(XMLConstants.FOLDER_NAME))
                    {
                        string fPath = Path.GetDirectoryName(exportedItem.Url);
                        alternateFilename = alternateFilename.Replace(XMLConstants.FOLDER_NAME, fPath.Substring(fPath.LastIndexOf(XMLConstants.BACK_SLASH) + 1));
                    }
                    // Same free-number search as the list-item overload: numbers start at 1 and
                    // rise until no file exists at the formatted path.
                    if (alternateFilename.Contains(XMLConstants.SEQUENCE_NUMBER))
                    {
                        int num = 1;
                        alternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER, XMLConstants.SEQUENCE_NUMBER_IN_STRING);
                        string newAlternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER_IN_STRING, num.ToString());
                        string newFilePath = String.Format(XMLConstants.ALTERNATE_FILE_PATH_FORMAT, Path.GetDirectoryName(filePath), newAlternateFilename, Path.GetExtension(filePath));
                        while (ioManager.FileService.FileExists(newFilePath))
                        {
                            num++;
                            newAlternateFilename = alternateFilename.Replace(XMLConstants.SEQUENCE_NUMBER_IN_STRING,
                                                                             num.ToString());
                            newFilePath = String.Format(XMLConstants.ALTERNATE_FILE_PATH_FORMAT,Path.GetDirectoryName(filePath), newAlternateFilename, Path.GetExtension(filePath));
                        }
                        alternateFilename = newAlternateFilename;
                    }
                }

            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_CONSTRUCTING_ALTERNATE_FILE_NAME, exc.Message);
            }

            return alternateFilename;
        }
        /// <summary>
        /// Builds the attachment folder name from the AttachmentFolderName template, but only for
        /// items that have attachments; otherwise the result is an empty string. ITEM_TITLE uses
        /// the TITLE value when the item data has one and falls back to NAME. The result has
        /// path-invalid characters replaced with '_'.
        /// </summary>
        private string GetAttachmentFolderName(SPListXExportedItem exportedItem)
        {
            string folderName = string.Empty;
            try
            {
                if (exportOptions.FileOptions.AttachmentFolderName != null && exportedItem.HasAttachments())
                {
                    folderName = exportOptions.FileOptions.AttachmentFolderName;
                    folderName = folderName.Replace(XMLConstants.ATTACHMENT_NAME, exportedItem.GetList().GetTitle());
                    // Unlike GetAlternateFileName for list items, the list-name token here comes
                    // from the parent of the item's list.
                    folderName = folderName.Replace(XMLConstants.ATTACHMENT_LIST_NAME, exportedItem.GetList().GetParent().GetTitle());
                    folderName = folderName.Replace(XMLConstants.ATTACHMENT_WEB_NAME, exportOptions.GetWebName());
                    folderName = folderName.Replace(XMLConstants.ATTACHMENT_DATE_AND_TIME, DateTime.Now.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                    folderName = folderName.Replace(XMLConstants.ITEM_VERSION, exportedItem.GetItemVersion().ToString());
                    if (exportedItem.GetXmlData().Contains(XMLConstants.TITLE))
                    {
                        folderName = folderName.Replace(XMLConstants.ITEM_TITLE, exportedItem.GetXmlData()[XMLConstants.TITLE].ToString());
                    }
                    else
                    {
                        folderName = folderName.Replace(XMLConstants.ITEM_TITLE, exportedItem.GetXmlData()[XMLConstants.NAME].ToString());
                    }
                    folderName = ReplaceInvalidCharInPath(folderName);
                }
            }
            catch (Exception exc)
            {
                // A failure here sets saveFileResultCode to -700 and fills errorMessage, which
                // keeps it apart from the codes SavetoDisk writes.
                saveFileResultCode = -700;
                errorMessage = exc.Message;
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_GETTING_ATTACHMENT_FOLDER_NAME, exc.Message);
            }
            return folderName;
        }
        /// <summary>
        /// Replaces each of the nine characters below with '_'. For example, "Q1: A/B" becomes "Q1_
        /// A_B". A null path starts an empty StringBuilder, so the result is an empty string.
        /// </summary>
        private string ReplaceInvalidCharInPath(string path)
        {
            StringBuilder validPath = new StringBuilder(path);
            try
            {
                char[] invalidChars = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };
                foreach (char invalidChar in invalidChars)
                {
                    validPath.Replace(invalidChar, '_');
                }
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_REPLACING_INVALID_CHARACTERS, exc.Message);
            }
            return validPath.ToString();
        }
        /// <summary>
        /// Picks LatestVersionFolderName when only the latest version is exported and
        /// VersionFolderName otherwise, then substitutes the list title, current time and the given
        /// version. If the chosen template is null, the first Replace throws, and after logging the
        /// method returns null.
        /// </summary>
        private string GetVersionsFolderName(CopyFilesProperties exportedItem, string version)
        {
            string versionFolderName = string.Empty;
            try
            {
                if (exportOptions.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                {
                    versionFolderName = exportOptions.FileOptions.LatestVersionFolderName;
                }
                else
                {
                    versionFolderName = exportOptions.FileOptions.VersionFolderName;
                }
                versionFolderName = versionFolderName.Replace(XMLConstants.ATTACHMENT_NAME, exportedItem.GetList().GetTitle());
                versionFolderName = versionFolderName.Replace(XMLConstants.ATTACHMENT_DATE_AND_TIME, DateTime.Now.ToString(XMLConstants.DEFAULT_DATETIME_FORMAT));
                versionFolderName = versionFolderName.Replace(XMLConstants.ATTACHMENT_VERSION_NAME, version);
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_Error, XMLConstants.EXCEPTION_THROWN_WHILE_DE_EXP_ON_ATTACH_VERSIONS, exc.Message);
            }
            return versionFolderName;
        }
        /// <summary>
        /// Writes one attachment or version to filePath, or to remoteStream when one is given,
        /// through the object's SaveToStream, and returns true only when that write succeeds. It
        /// records the outcome in saveFileResultCode: 1 for created, 3 for overwritten, -1 for most
        /// failures, -2 for access denied on a new file and -3 for other IO errors. On success it
        /// may restore file times and updates the size and file counters.
        /// </summary>
        private bool SavetoDisk(string filePath, object copyFileProperties, DateTime createdDate, DateTime modifiedDate, Stream remoteStream)
        {
            bool success = false;
            Stream fileStream = null;
            BinaryWriter binaryWriter = null;
            FileMode fileMode = FileMode.CreateNew;
            Stream dataStream = null;
            bool IsVersion = false;
            DateTime tmpCreatedDate = DateTime.Now;
            DateTime tmpModifiedDate = DateTime.Now;
            string sRelativeURL = string.Empty;
            CopyFilesProperties copyFileProp = null;
            SPListXExportedVersion exportedItem = null;
            // Cleared on entry and set again only by the write step, so it describes this call
            // alone.
            exceptionAtFileHandling = false;
            try
            {
                if (copyFileProperties != null)
                {
                    // The types are compared exactly, so an object of any other type, a derived
                    // type included, takes the last else branch and nothing is written.
                    if (typeof(CopyFilesProperties).Equals(copyFileProperties.GetType()))
                    {
                        copyFileProp = (CopyFilesProperties)copyFileProperties;
                        sRelativeURL = copyFileProp.SourceURL;
                        attachmentPath = filePath;
                        currentFileDetail = (string)copyFileProp.ItemDataValues[XMLConstants.TYPE];
                        size = ConvertToMegaBytes(Convert.ToInt64(copyFileProp.ItemDataValues[XMLConstants.SIZE]));
                        lastSize = size.ToString();
                        // In job mode 1 the file times come from the attachment itself. In other
                        // modes the createdDate and modifiedDate parameters are applied in the
                        // final block instead.
                        if (SPListXExporter.Instance.JobMode == 1)
                        {
                            tmpCreatedDate = copyFileProp.CreatedByDateTime;
                            tmpModifiedDate = copyFileProp.ModifiedByDateTime;
                        }

                        try
                        {
                            // A non-null dataStream is what lets the write block below run. If
                            // creating it throws, the failure fields are set and the file is never
                            // opened.
                            ReleaseMemory();
                            dataStream = new MemoryStream();
                        }
                        catch (Exception exc)
                        {
                            saveFileResultCode = -1;
                            errorMessage = XMLConstants.EXCEPTION_THROWN_WHILE_ATTACHMENT_DOWNLOADING;
                            lastErrorMessage = XMLConstants.ERROR;
                            success = false;
                            LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, exc.Message, sRelativeURL);
                        }
                    }
                    else if (typeof(SPListXExportedVersion).Equals(copyFileProperties.GetType()))
                    {
                        exportedItem = (SPListXExportedVersion)copyFileProperties;
                        IsVersion = true;
                        sRelativeURL = exportedItem.GetSourceURL();
                        attachmentPath = filePath;
                        currentFileDetail = exportedItem.GetItemVersion().ToString();
                        size = ConvertToMegaBytes(exportedItem.GetItemSize());
                        lastSize = size.ToString();
                        // For a version, the created time comes from the parent item and the
                        // modified time from the version itself.
                        tmpCreatedDate = exportedItem.GetItem().CreatedByDateTime;
                        tmpModifiedDate = exportedItem.GetModifiedDateTime();
                        try
                        {
                            ReleaseMemory();
                            dataStream = new MemoryStream();
                        }
                        catch (Exception exc)
                        {
                            saveFileResultCode = -1;
                            errorMessage = XMLConstants.EXCEPTION_THROWN_WHILE_ATTACHMENT_DOWNLOADING;
                            lastErrorMessage = XMLConstants.ERROR;
                            success = false;
                            LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, XMLConstants.WHILE_PREPARING_VERSION_STREAM, exc.Message, sRelativeURL);
                        }
                    }
                    else
                    {
                        // Any other source type leaves dataStream null, so the method returns
                        // false without touching the disk.
                        dataStream = null;
                    }
                }

                if (dataStream != null)
                {
                    // The existence check picks the file mode and the initial result code.
                    // CreateNew fails with an IOException if a file appears at the path after this
                    // check, and that lands in the -3 handler.
                    if (!ioManager.FileService.FileExists(filePath))
                    {
                        fileMode = FileMode.CreateNew;
                        saveFileResultCode = 1;
                        if (SPListXExporter.Instance.JobMode == 1)
                        {
                            saveFileResultMessage = XMLConstants.FILE_CREATED;
                        }
                        else
                        {
                            saveFileResultMessage = XMLConstants.FILE_CREATED_BY_GEARUP;
                        }
                    }
                    else
                    {
                        fileMode = FileMode.Truncate;
                        saveFileResultCode = 3;
                    }

                    try
                    {

                        // A supplied stream is written to directly; otherwise the file is created on disk.
                        if (remoteStream != null)
                        {
                            fileStream = remoteStream;
                            binaryWriter = new BinaryWriter(fileStream);
                        }
                        else
                        {
                            fileStream = ioManager.FileService.CreateFile(filePath, fileMode);
                            binaryWriter = new BinaryWriter(fileStream);
                        }
                        // A version object takes precedence over attachment properties. Exactly
                        // one of them is set when this point is reached.
                        try
                        {
                            if (exportedItem != null)
                            {
                                exportedItem.SaveToStream(binaryWriter, default(ApplicationProtocolLayerType));
                            }
                            else if (copyFileProp != null)
                            {
                                copyFileProp.SaveToStream(binaryWriter, default(ApplicationProtocolLayerType));
                            }
                            // Outside job mode 1, when several versions are kept, the size is
                            // taken from the bytes actually written. That length is also stored
                            // back into the attachment's SIZE entry, which CopyAttachments later
                            // adds to totalAttachmentSize.
                            if (SPListXExporter.Instance.JobMode != 1 && (int)exportOptions.Scope.SpecifiedVersions.MaximumVersions > 1)
                            {
                                //if version are considered we are updating version details with actual file size. 
                                size = ConvertToMegaBytes(binaryWriter.BaseStream.Length);
                                if (copyFileProp != null)
                                {
                                    if (copyFileProp.ItemDataValues.ContainsKey(XMLConstants.SIZE))
                                    {
                                        copyFileProp.ItemDataValues[XMLConstants.SIZE] = binaryWriter.BaseStream.Length;
                                    }
                                    else
                                    {
                                        copyFileProp.ItemDataValues.Add(XMLConstants.SIZE, binaryWriter.BaseStream.Length);
                                    }
                                }
                            }
                            exceptionAtFileHandling = false;
                            success = true;
                        }
                        catch (Exception exc)
                        {
                            // A second attempt is made only when nothing has been written yet. If
                            // the stream already holds data, the failure codes are set and success
                            // stays false.
                            success = false;
                            exceptionAtFileHandling = true;
                            LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, XMLConstants.WHILE_SAVING_TO_STREAM, exc.Message, sRelativeURL);
                            try
                            {
                                if (fileStream.Position == 0) //if error occures before saving stream we are trying again so that atleast valid empty files are copied. So that attachment count will be same. Security and user issues.
                                {
                                    if (exportedItem != null)
                                    {
                                        exportedItem.SaveToStream(binaryWriter, default(ApplicationProtocolLayerType));
                                    }
                                    else if (copyFileProp != null)
                                    {
                                        copyFileProp.SaveToStream(binaryWriter, default(ApplicationProtocolLayerType));
                                    }
                                    exceptionAtFileHandling = false;
                                    success = true;
                                }
                                else
                                {
                                    saveFileResultCode = -1;
                                    saveFileResultMessage = XMLConstants.FAILED;
                                    errorMessage = XMLConstants.EXCEPTION_THROWN_WHILE_ATTACHMENT_DOWNLOADING;
                                    lastErrorMessage = XMLConstants.ERROR;
                                }
                            }
                            catch (Exception exc2)
                            {
                                saveFileResultCode = -1;
                                saveFileResultMessage = XMLConstants.FAILED;
                                errorMessage = XMLConstants.EXCEPTION_THROWN_WHILE_ATTACHMENT_DOWNLOADING;
                                lastErrorMessage = XMLConstants.ERROR;
                                exceptionAtFileHandling = true;
                                success = false;
                                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, XMLConstants.WHILE_RETRYING_SAVE_TO_STREAM, exc2.Message, sRelativeURL);
                            }
                        }
                    }
                    catch (ArgumentException argExc)
                    {
                        saveFileResultCode = -1;
                        saveFileResultMessage = XMLConstants.FAILED;
                        errorMessage = XMLConstants.FILE_PATH_IS_INVALID;
                        lastErrorMessage = XMLConstants.ERROR;
                        success = false;
                        string msg = string.Format(XMLConstants.FILE_PATH_IS_INVALID_IN_DETAIL, filePath, argExc.Message);
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_IllegalCharacterFileCopyIssue, XMLConstants.ILLEGAL_CHARACTER_IN_FILE_PATH, msg);
                    }
                    catch (PathTooLongException longPath)
                    {
                        saveFileResultCode = -1;
                        saveFileResultMessage = XMLConstants.FAILED;
                        errorMessage = XMLConstants.PATH_IS_GREAT_THAN_MAXIMUM_ALLOWED_LENGTH;
                        success = false;
                        lastErrorMessage = XMLConstants.ERROR;
                        string msg = String.Format(XMLConstants.PATH_TOO_LONG_IN_DETAIL, filePath, longPath.Message);
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, msg);
                    }
                    catch (UnauthorizedAccessException unauthorize)
                    {
                        // Access denied while creating a new file gives -2, and while truncating
                        // an existing one gives -1.
                        if (saveFileResultCode == 1)
                        {
                            saveFileResultCode = -2;
                        }
                        else
                        {
                            saveFileResultCode = -1;
                        }
                        saveFileResultMessage = XMLConstants.FAILED;
                        errorMessage = XMLConstants.DEST_FILE_IS_CHECKED_OUT;
                        int errorCode = Marshal.GetHRForException(unauthorize);
                        success = false;
                        lastErrorMessage = XMLConstants.ERROR;
                        string msg = String.Format(XMLConstants.UNAUTHORIZE_ACCESS_EXCEPTION, filePath, errorCode, unauthorize.Message);
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, msg);
                    }
                    catch (IOException ioException)
                    {
                        saveFileResultCode = -3;
                        saveFileResultMessage = XMLConstants.FAILED;
                        errorMessage = XMLConstants.COULD_NOT_WRITE_TO_FILE_SYSTEM;
                        int errorCode = Marshal.GetHRForException(ioException);
                        success = false;
                        lastErrorMessage = XMLConstants.ERROR;
                        string msg = String.Format(XMLConstants.UNAUTHORIZE_OR_SECURITY_EXCEPTION, filePath, errorCode, ioException.Message);
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, msg);
                    }
                    catch (OutOfMemoryException memoryEx)
                    {
                        saveFileResultCode = -1;
                        errorMessage = XMLConstants.OUT_OF_MEMORY;
                        success = false;
                        string msg = string.Format(XMLConstants.OUT_OF_MEMORY_IN_DETAIL, filePath, memoryEx.Message);
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, msg);
                        lastErrorMessage = XMLConstants.ERROR;

                    }
                    catch (Exception exc)
                    {
                        saveFileResultCode = -1;
                        errorMessage = XMLConstants.FAILED_TO_COPY_ATTACHMENT;
                        string msg = string.Format(XMLConstants.FILE_SAVING_EXCEPTION, filePath, exc.Message);
                        lastErrorMessage = XMLConstants.ERROR;
                        success = false;
                        LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, msg);
                    }
                    finally
                    {
                        // For an overwrite, the message depends on errorMessage. That is an
                        // instance field this method does not clear on entry, so it holds whatever
                        // text was last stored in it, whether by this save or an earlier one.
                        if (saveFileResultCode == 3)
                        {
                            if (string.IsNullOrEmpty(errorMessage))
                            {
                                if (SPListXExporter.Instance.JobMode == 1)
                                {
                                    saveFileResultMessage = XMLConstants.FILE_OVERWRITTEN;
                                }
                                else
                                {
                                    saveFileResultMessage = XMLConstants.FILE_OVERWRITTEN_BY_GEARUP;
                                }
                            }
                            else
                            {
                                saveFileResultMessage = XMLConstants.FILE_OVERWRITE_FAILED;
                            }
                        }
                        // Closing the BinaryWriter also closes its underlying stream, so a
                        // caller-supplied remoteStream is closed here as well and cannot be
                        // reused.
                        if (binaryWriter != null)
                        {
                            binaryWriter.Flush();
                            binaryWriter.Close();
                            binaryWriter = null;
                        }
                        if (fileStream != null)
                        {
                            fileStream.Close();
                            fileStream = null;
                        }
                        // The FileService's shared fileRemoteStream is closed and cleared after
                        // every save, so each save starts with a fresh one.
                        if (ioManager.FileService.fileRemoteStream != null)
                        {
                            ioManager.FileService.fileRemoteStream.Close();
                            ioManager.FileService.fileRemoteStream = null;
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                saveFileResultCode = -1;
                errorMessage = XMLConstants.FAILED_TO_COPY_ATTACHMENT;
                lastErrorMessage = XMLConstants.ERROR;
                success = false;
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_FileCopyIssue, XMLConstants.A_FILE_COPY_PROCESS_FAILED, exc.Message, sRelativeURL);
            }
            finally
            {
                // Runs on every path, including the early return when dataStream was never
                // created.
                if (dataStream != null)
                {
                    dataStream.Close();
                    dataStream.Dispose();
                    dataStream = null;
                }

                if (success)
                {

                    // File times are restored only after a successful write. Job mode 1 restores
                    // them only when packaging is off and uses the source's own dates, while other
                    // modes use the dates passed in.
                    if (SPListXExporter.Instance.JobMode == 1 && !exportOptions.CompressionSettings.EnablePackaging)
                    {
                        if (exportOptions.FileOptions.RetainCreatedDate)
                        {
                            ioManager.FileService.SetCreationTime(filePath, tmpCreatedDate);
                        }
                        if (exportOptions.FileOptions.RetainModifiedDate)
                        {
                            ioManager.FileService.SetLastWriteTime(filePath, tmpModifiedDate);
                        }
                    }
                    else if (SPListXExporter.Instance.JobMode != 1)
                    {
                        if (exportOptions.FileOptions.RetainCreatedDate)
                        {
                            ioManager.FileService.SetCreationTime(filePath, createdDate);
                        }
                        if (exportOptions.FileOptions.RetainModifiedDate)
                        {
                            ioManager.FileService.SetLastWriteTime(filePath, modifiedDate);
                        }
                    }
                    if (binaryWriter != null)
                    {
                        binaryWriter.Flush();
                        binaryWriter.Close();
                    }
                    if (fileStream != null)
                    {
                        fileStream.Close();
                        fileStream = null;
                    }
                    if (ioManager.FileService.fileRemoteStream != null)
                    {
                        ioManager.FileService.fileRemoteStream.Dispose();
                        ioManager.FileService.fileRemoteStream.Close();
                        ioManager.FileService.fileRemoteStream = null;
                    }
                    // Counters move only for a successful create or overwrite. Code 1 adds the
                    // size and counts a version, or counts a file as noofFiles in job mode 1 and
                    // as noofFilesCopied otherwise. Code 3 adds the size and counts an overwrite.
                    switch (saveFileResultCode)
                    {
                        case 1:

                            V5Size += size;
                            attachmentTotalSize += size;
                            if (IsVersion)
                            {
                                noofVersions = noofVersions + 1;
                            }
                            else
                            {
                                if (SPListXExporter.Instance.JobMode == 1)
                                {
                                    noofFiles = noofFiles + 1;
                                }
                                else
                                {
                                    currentFileDetail = "";
                                    noofFilesCopied = noofFilesCopied + 1;
                                }
                            }
                            break;

                        case 3:

                            V5Size += size;
                            attachmentTotalSize += size;
                            noofFilesOverwritten = noofFilesOverwritten + 1;
                            break;

                    }
                }
            }
            return success;
        }
        /// <summary>
        /// Removes filePath if it exists. Any failure is logged under the illegal-character issue
        /// type and not rethrown, so callers go on as if the delete had run.
        /// </summary>
        private void DeleteFile(string filePath)
        {
            try
            {
                if (ioManager.FileService.FileExists(filePath))
                {
                    ioManager.FileService.DeleteFile(filePath);

                }
            }
            catch (Exception exc)
            {
                LoggingService.Instance.WriteToLog(LoggingService.IssueTypeID_IllegalCharacterFileCopyIssue, XMLConstants.EXCEPTION_THROWN_WHILE_DELETING_FILE, filePath, exc.Message);
            }
        }
    }
}
