/*
 * Migrates one folder or list item and its contents from a source SharePoint list to a target, and
 * uploads attachments, fills field values and strips custom document properties along the way.
 * MigrateItem is the entry point: it exports the folder or file, records alert and workflow
 * mappings, migrates permissions, then walks into child items and folders. ProcessStream and
 * ApplyFieldValues write their outcome into shared per-item state (statusCode, statusText,
 * statusDetail, itemUrl, fieldValues, errorMessages) that WriteItemStatus and later steps read.
 * MigrateItem clears the URL and message fields at its start, so callers should let it run before
 * these helpers report on an item. StripCustomProperties may hand back a different stream than it
 * was given, so callers must use its return value.
 */
using AuthModels;
using ItemModels;
using Logging;
using Microsoft.SharePoint.Client;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Xml.Serialization;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Uploads one attachment stream to a list item and reports the result through the shared
        /// status fields. It first picks a free attachment name; if that name already exists
        /// nothing is uploaded and no status is written. Otherwise the upload goes either through
        /// ViewUpdater as a byte array or through the item's own AddAttachment with the stream, and
        /// success or failure updates the counters and status that WriteItemStatus then records.
        /// </summary>
        private void ProcessStream(Stream stream, FileItem item, string fileName)
        {
            byte[] content = null;
            string error = string.Empty;
            // Set only once an upload is really tried; the finally block uses it so that a name
            // collision, or an exception thrown while picking the name, produces no status row.
            bool attempted = false;
            // Filled by reference from FindAvailableAttachmentName.
            bool nameExists = false;
            // Rewinds the stream so both upload paths read the whole content, even if the caller
            // already read from it.
            stream.Position = 0L;
            try
            {
                // May return a different name than the one passed in; the returned name is the one
                // used for the upload, the error text and the item URL.
                fileName = FindAvailableAttachmentName(item, fileName, ref nameExists);
                if (!nameExists)
                {
                    attempted = true;
                    // The byte-array path needs four things: a length below int.MaxValue (so the
                    // cast to int for ReadBytes is valid), a ViewUpdater, its
                    // UploadAttachmentsAsBinary option, and a server version family below 2. Any
                    // other case takes the stream path in the else branch.
                    if (2147483647L > stream.Length && ViewUpdater != null && ViewUpdater.UploadAttachmentsAsBinary && (int)SiteSettings.GetWeb().GetServerInfo().GetVersionFamily() < 2)
                    {
                        // Disposing the BinaryReader also closes the underlying stream, so the
                        // stream cannot be read again after this branch.
                        using (BinaryReader binaryReader = new BinaryReader(stream))
                        {
                            // Reads the whole attachment into memory at once; for a 10 MB file
                            // this allocates a 10 MB array.
                            content = binaryReader.ReadBytes((int)stream.Length);
                            error = ViewUpdater.AddAttachment(item, fileName, content);
                            if (!string.IsNullOrEmpty(error))
                            {
                                error += Strings.AttachmentNameOpen() + fileName + Strings.AttachmentNameClose();
                            }
                            // Drops the reference to the buffer once the upload call has returned.
                            content = null;
                        }
                    }
                    else
                    {
                        // The versioning-related flag passed to CanAddAttachment is true only when
                        // the target list has versioning on and the
                        // AddAttachmentRegardlesOfVersion option is off.
                        bool ct = item.GetList().IsVersioningEnabled() && !ExportConfig.ItemOptions.AddAttachmentRegardlesOfVersion;
                        // When CanAddAttachment says no, the upload is never attempted and the
                        // generic failure text becomes the error.
                        bool canAdd = item.CanAddAttachment(ct);
                        if (canAdd)
                        {
                            error = item.AddAttachment(fileName, stream);
                            if (!string.IsNullOrEmpty(error))
                            {
                                error += Strings.AttachmentNameOpen() + fileName + Strings.AttachmentNameClose();
                            }
                        }
                        else
                        {
                            error = Strings.AttachmentFailed();
                        }
                    }
                    // An empty error string is how both upload paths signal success; any non-empty
                    // text, including the appended file name, counts as failure.
                    if (string.IsNullOrEmpty(error))
                    {
                        attachmentCount++;
                        processedSize += (double)itemSize;
                        // processedSize gets itemSize as is, while processedBytes gets itemSize
                        // times 1024, and only when the list base type is not 1. For example,
                        // itemSize 5 adds 5 to processedSize and 5120.0 to processedBytes.
                        if (FieldMappingSource.GetBaseType() != 1)
                        {
                            double sizeInBytes = (double)itemSize * 1024.0;
                            processedBytes += sizeInBytes;
                        }
                        statusText = Strings.AttachmentMigrated();
                        totalProcessedSize += (ulong)itemSize;
                        // Builds the attachment URL from the site URL, the attachments folder
                        // text, the item id, a separator and the final file name.
                        itemUrl = SiteSettings.GetUrl() + Strings.AttachmentsFolder() + item.GetId() + Strings.PathSeparator() + fileName;
                        item.MarkUpdated();
                    }
                    else
                    {
                        // Status code -4 marks a failed attachment here; the detail carries the
                        // error text, and the URL points at the item instead of the attachment.
                        statusCode = -4;
                        statusDetail = error;
                        itemUrl = item.GetUrl();
                        statusText = Strings.AttachmentFailed();
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions, including one from FindAvailableAttachmentName, set the failure
                // status but only log ex.Message; statusDetail keeps whatever value it had before.
                statusCode = -4;
                statusText = Strings.AttachmentFailed();
                ExportLogger.GetInstance().WriteToLog(Strings.LogSourceAttachment(), Strings.LogAddAttachmentFailed(), ex.Message);
            }
            finally
            {
                // Writes exactly one status row per attempted upload, whether it succeeded,
                // returned an error or threw.
                if (attempted)
                {
                    WriteItemStatus();
                }
            }
        }

        /// <summary>
        /// Fills fieldValues, keyed by target internal name, with a ColumnInfo for every mapped
        /// column that is not excluded. Each value comes from metadataValues (with date
        /// reformatting) when the column uses mapped values or is one of the listed field and
        /// template pairs, and from sourceValues otherwise. Per-column failures are collected in
        /// errors and appended to errorMessages at the end, while the fieldValues entry is still
        /// written with whatever value was reached.
        /// </summary>
        private void ApplyFieldValues(DocumentSetRef documentSet, Hashtable sourceValues, Hashtable metadataValues, bool useSourceValues)
        {
            // Holds the value for the current column; it is reset to null at the top of every
            // iteration.
            object value = null;
            string sourceName = string.Empty;
            ColumnInfo column;
            StringBuilder errors = new StringBuilder();
            // InvariantCulture is only the fallback for the declaration. If the source culture
            // name on the next line is not valid, the constructor throws into the outer catch, so
            // no column is processed at all and the failure is only logged.
            System.Globalization.CultureInfo cultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            try
            {
                cultureInfo = new System.Globalization.CultureInfo(FieldMappingSource.GetCultureName(), useUserOverride: false);
                foreach (ColumnDefinition definition in ViewCollection.ColumnMap.Keys)
                {
                    column = ViewCollection.ColumnMap[definition];
                    sourceName = column.SourceName;
                    // Exclusion compares internal names ignoring case, so an excluded column named
                    // "Title" also skips a mapped "TITLE".
                    bool excluded = false;
                    foreach (ColumnDefinition excludedColumn in ViewCollection.ExcludedColumns)
                    {
                        if (string.Equals(excludedColumn.GetInternalName(), definition.GetInternalName(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            excluded = true;
                            break;
                        }
                    }
                    if (excluded)
                    {
                        continue;
                    }
                    // User columns are resolved against the source web before the value is chosen;
                    // the result is written to column.Value, and the branches below then assign
                    // column.Value again.
                    if (string.Equals(column.FieldType, Strings.UserFieldType(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        string errMsg = string.Empty;
                        if (column.Value != null)
                        {
                            column.Value = FieldMappingSource.GetWeb().RequestManager.GetUserService().ResolveUser(FieldMappingSource.GetWeb().GetSiteUrl(), FieldMappingSource.GetWeb().RequestManager, column.Value.ToString(), FieldMappingSource, ref errMsg);
                        }
                    }
                    // Resetting here keeps a value from the previous column from leaking into a
                    // column whose lookup finds nothing or throws.
                    value = null;
                    // Takes the metadata branch when the column is flagged UseMappedValue, or when
                    // a specific field matches the source list's base template: the wiki content
                    // field with 119, the discussion body with 108, the announcement body with
                    // 104, or either task field with 107.
                    if (column.UseMappedValue || ((string.Equals(definition.GetInternalName(), Strings.WikiContentField(), StringComparison.InvariantCultureIgnoreCase) && FieldMappingSource.GetBaseTemplate() == 119) || (string.Equals(definition.GetInternalName(), Strings.DiscussionBodyField(), StringComparison.InvariantCultureIgnoreCase) && FieldMappingSource.GetBaseTemplate() == 108) || (string.Equals(definition.GetInternalName(), Strings.AnnouncementBodyField(), StringComparison.InvariantCultureIgnoreCase) && FieldMappingSource.GetBaseTemplate() == 104) || (string.Equals(definition.GetInternalName(), Strings.TaskField(), StringComparison.InvariantCultureIgnoreCase) && FieldMappingSource.GetBaseTemplate() == 107) || (string.Equals(definition.GetInternalName(), Strings.TaskAlternateField(), StringComparison.InvariantCultureIgnoreCase) && FieldMappingSource.GetBaseTemplate() == 107)))
                    {
                        // Lookup accepts the target name in encoded or raw form; when neither key
                        // is present, the code falls through to the source-value or null branches.
                        if (metadataValues != null && (metadataValues.ContainsKey(TokenEncoder.ValueParser.EncodeName(column.TargetName)) || metadataValues.ContainsKey(column.TargetName)))
                        {
                            // For the special target or source field, the value is read by the
                            // encoded source name instead of the target name, even though the key
                            // check above used the target name.
                            if (column.TargetName == Strings.SpecialTargetField() || column.SourceName == Strings.SpecialSourceField())
                            {
                                value = metadataValues[TokenEncoder.ValueParser.EncodeName(column.SourceName)];
                            }
                            else if (metadataValues.ContainsKey(TokenEncoder.ValueParser.EncodeName(column.TargetName)))
                            {
                                value = metadataValues[TokenEncoder.ValueParser.EncodeName(column.TargetName)];
                            }
                            else
                            {
                                value = metadataValues[column.TargetName];
                            }
                            // The raw metadata value is stored first, so if date handling throws,
                            // the finally block still saves the unconverted value.
                            column.Value = value;
                            try
                            {
                                // Only DateTime and Date column types are reformatted; every other
                                // type keeps the metadata value untouched.
                                if (value != null && (column.FieldType == Strings.DateTimeFieldType() || column.FieldType == Strings.DateFieldType()))
                                {
                                    DateTime result = DateTime.Now;
                                    // ConvertToUtc tries the parsers in this order: two exact UTC
                                    // formats, then an exact local format, then a general culture
                                    // parse. The first one that matches decides the output.
                                    if (column.ConvertToUtc)
                                    {
                                        // Both exact formats parse with AssumeLocal, so the next
                                        // step treats the parsed time as local machine time when
                                        // it converts it to UTC.
                                        if (DateTime.TryParseExact(column.Value.ToString(), Strings.UtcDateFormat(), cultureInfo, System.Globalization.DateTimeStyles.AssumeLocal, out result) || DateTime.TryParseExact(column.Value.ToString(), Strings.UtcDateFormatAlternate(), cultureInfo, System.Globalization.DateTimeStyles.AssumeLocal, out result))
                                        {
                                            // Formats with the culture's DateTimeFormat only,
                                            // which gives the culture's general date and time
                                            // pattern.
                                            string utcText = result.ToUniversalTime().ToString(cultureInfo.DateTimeFormat);
                                            // Re-parses the UTC text so that the source time-zone
                                            // offset, in minutes, can be added. For example, an
                                            // offset of 60 moves 10:00 UTC to 11:00. If the
                                            // re-parse fails, the plain UTC text is kept with no
                                            // offset.
                                            if (DateTime.TryParse(utcText, cultureInfo, System.Globalization.DateTimeStyles.AssumeLocal, out result))
                                            {
                                                column.Value = result.AddMinutes(FieldMappingSource.GetTimeZoneOffset()).ToString(cultureInfo.DateTimeFormat);
                                            }
                                            else
                                            {
                                                column.Value = utcText;
                                            }
                                        }
                                        else if (DateTime.TryParseExact(column.Value.ToString(), Strings.LocalDateFormat(), cultureInfo, System.Globalization.DateTimeStyles.AssumeLocal, out result))
                                        {
                                            // A local-format value gets the source offset in
                                            // minutes added directly, with no UTC conversion
                                            // first.
                                            column.Value = result.AddMinutes(FieldMappingSource.GetTimeZoneOffset()).ToString(cultureInfo.DateTimeFormat);
                                        }
                                        else if (DateTime.TryParse(column.Value.ToString(), cultureInfo, System.Globalization.DateTimeStyles.None, out result))
                                        {
                                            // The general fallback only normalises the text to the
                                            // culture's format; it applies neither UTC conversion
                                            // nor offset. A value that matches no parser keeps its
                                            // original text.
                                            column.Value = result.ToString(cultureInfo.DateTimeFormat);
                                        }
                                    }
                                    else
                                    {
                                        DateTime parsed = DateTime.Now;
                                        // Without ConvertToUtc, a parseable value is only
                                        // reformatted in the culture's general pattern;
                                        // unparseable text is left as it was.
                                        if (DateTime.TryParse(column.Value.ToString(), cultureInfo, System.Globalization.DateTimeStyles.None, out parsed))
                                        {
                                            column.Value = parsed.ToString(cultureInfo.DateTimeFormat);
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                errors.AppendFormat(Strings.FieldErrorFormat(), definition.GetTitle(), ex.Message);
                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogApplyFieldValuesFailed(), definition.GetTitle(), sourceName, column.ConvertToUtc, ex.Message);
                            }
                            finally
                            {
                                // Runs even after a conversion error, so every column that matched
                                // metadata gets an entry in fieldValues.
                                fieldValues[definition.GetInternalName()] = column;
                            }
                        }
                        else if (useSourceValues)
                        {
                            try
                            {
                                // A null sourceValues leaves value null, and the finally block
                                // then stores a null value for the column.
                                if (sourceValues != null)
                                {
                                    value = sourceValues[sourceName];
                                    // For template 108 on a version family below 2, the body
                                    // column takes its value from the alternate body field instead
                                    // of the mapped source name.
                                    if (FieldMappingSource.GetBaseTemplate() == 108 && definition.GetInternalName() == Strings.BodyField() && (int)FieldMappingSource.GetWeb().GetServerInfo().GetVersionFamily() < 2)
                                    {
                                        value = sourceValues[Strings.AlternateBodyField()];
                                    }
                                }
                            }
                            catch (Exception ex2)
                            {
                                errors.AppendFormat(Strings.FieldErrorFormat(), definition.GetTitle(), ex2.Message);
                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogApplyFieldValuesFailed(), definition.GetTitle(), sourceName, column.ConvertToUtc, ex2.Message);
                            }
                            finally
                            {
                                // The entry is stored even when reading the source value threw, so
                                // the column is written with null.
                                column.Value = value;
                                fieldValues[definition.GetInternalName()] = column;
                            }
                        }
                        else
                        {
                            // A mapped column with no metadata value, when source values are not
                            // wanted, is stored with a null value.
                            column.Value = value;
                            fieldValues[definition.GetInternalName()] = column;
                        }
                    }
                    else
                    {
                        try
                        {
                            // Reading a missing key from a Hashtable returns null rather than
                            // throwing, so an unmapped source name just gives a null value.
                            if (sourceValues != null)
                            {
                                value = sourceValues[sourceName];
                            }
                        }
                        catch (Exception ex3)
                        {
                            errors.AppendFormat(Strings.FieldErrorFormat(), definition.GetTitle(), ex3.Message);
                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogApplyFieldValuesFailed(), definition.GetTitle(), sourceName, column.ConvertToUtc, ex3.Message);
                        }
                        finally
                        {
                            column.Value = value;
                            fieldValues[definition.GetInternalName()] = column;
                        }
                    }
                }
            }
            catch (Exception ex4)
            {
                // Only exceptions from outside the per-column handlers reach here, such as the
                // culture constructor or the user resolution; they are logged but not added to
                // errors.
                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogApplyFieldValuesFailed(), ex4.Message);
            }
            finally
            {
                // Runs even after an outer failure, so errors collected before the failure still
                // reach errorMessages.
                if (errors.Length > 0)
                {
                    // Cuts the last two characters off the collected text before passing it to
                    // AppendMessage; this assumes each entry written with FieldErrorFormat ends in
                    // at least two characters that are unwanted after the final entry.
                    errors.Remove(errors.Length - 2, 2);
                    errorMessages = AppendMessage(errors.ToString(), errorMessages);
                }
            }
        }

        /// <summary>
        /// Returns a stream holding the document without its custom properties when
        /// ShouldRemoveCustomProperties is set; otherwise it returns the incoming stream unchanged.
        /// Word, Excel and PowerPoint files, matched by extension, are edited in place with the
        /// Open XML SDK. Other files go through a temp file and DSOFile, and come back as a new
        /// MemoryStream. Any exception outside the inner handlers is logged and the incoming stream
        /// is returned in whatever position it was left.
        /// </summary>
        private Stream StripCustomProperties(Stream stream, string fileName)
        {
            try
            {
                // When removal is off, the stream comes back with its position unchanged, not
                // rewound.
                if (ItemLookup.ShouldRemoveCustomProperties())
                {
                    // The extension check is case-sensitive EndsWith, so a name whose extension
                    // differs only in case falls through to the temp-file path.
                    if (fileName.EndsWith(Strings.WordExtension()))
                    {
                        // Opening the package editable means that disposing it at the end of the
                        // using block saves the changes back into the same stream, so the stream
                        // must be writable and seekable.
                        using (DocumentFormat.OpenXml.Packaging.WordprocessingDocument wordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(stream, isEditable: true))
                        {
                            DocumentFormat.OpenXml.Packaging.CustomFilePropertiesPart customFilePropertiesPart = wordprocessingDocument.CustomFilePropertiesPart;
                            // A document with no custom-properties part gets a new empty one, so
                            // after this call the package always has that part.
                            if (customFilePropertiesPart == null)
                            {
                                customFilePropertiesPart = wordprocessingDocument.AddCustomFilePropertiesPart();
                                customFilePropertiesPart.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                DocumentFormat.OpenXml.OpenXmlElementList childElements = customFilePropertiesPart.Properties.ChildElements;
                                foreach (DocumentFormat.OpenXml.OpenXmlElement item in childElements)
                                {
                                    // Only properties whose name attribute equals
                                    // Strings.RemovedPropertyName(), ignoring case, are removed;
                                    // all other custom properties stay.
                                    if (string.Equals(item.GetAttribute(Strings.NameAttribute(), "").Value, Strings.RemovedPropertyName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        customFilePropertiesPart.Properties.RemoveChild(item);
                                    }
                                }
                            }
                        }
                        // Rewinds after the package has saved its changes, so the caller reads the
                        // edited document from the beginning.
                        stream.Position = 0L;
                        return stream;
                    }
                    // Same steps as the Word branch, for spreadsheet packages.
                    if (fileName.EndsWith(Strings.ExcelExtension()))
                    {
                        using (DocumentFormat.OpenXml.Packaging.SpreadsheetDocument spreadsheetDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(stream, isEditable: true))
                        {
                            DocumentFormat.OpenXml.Packaging.CustomFilePropertiesPart customFilePropertiesPart2 = spreadsheetDocument.CustomFilePropertiesPart;
                            if (customFilePropertiesPart2 == null)
                            {
                                customFilePropertiesPart2 = spreadsheetDocument.AddCustomFilePropertiesPart();
                                customFilePropertiesPart2.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                DocumentFormat.OpenXml.OpenXmlElementList childElements2 = customFilePropertiesPart2.Properties.ChildElements;
                                foreach (DocumentFormat.OpenXml.OpenXmlElement item2 in childElements2)
                                {
                                    if (string.Equals(item2.GetAttribute(Strings.NameAttribute(), "").Value, Strings.RemovedPropertyName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        customFilePropertiesPart2.Properties.RemoveChild(item2);
                                    }
                                }
                            }
                        }
                        stream.Position = 0L;
                        return stream;
                    }
                    // Same steps again, for presentation packages.
                    if (fileName.EndsWith(Strings.PowerPointExtension()))
                    {
                        using (DocumentFormat.OpenXml.Packaging.PresentationDocument presentationDocument = DocumentFormat.OpenXml.Packaging.PresentationDocument.Open(stream, isEditable: true))
                        {
                            DocumentFormat.OpenXml.Packaging.CustomFilePropertiesPart customFilePropertiesPart3 = presentationDocument.CustomFilePropertiesPart;
                            if (customFilePropertiesPart3 == null)
                            {
                                customFilePropertiesPart3 = presentationDocument.AddCustomFilePropertiesPart();
                                customFilePropertiesPart3.Properties = new DocumentFormat.OpenXml.CustomProperties.Properties();
                            }
                            else
                            {
                                DocumentFormat.OpenXml.OpenXmlElementList childElements3 = customFilePropertiesPart3.Properties.ChildElements;
                                foreach (DocumentFormat.OpenXml.OpenXmlElement item3 in childElements3)
                                {
                                    if (string.Equals(item3.GetAttribute(Strings.NameAttribute(), "").Value, Strings.RemovedPropertyName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        customFilePropertiesPart3.Properties.RemoveChild(item3);
                                    }
                                }
                            }
                        }
                        stream.Position = 0L;
                        return stream;
                    }
                    // For all other extensions the file is copied into the temp folder, stripped
                    // there with DSOFile, and read back into memory. Unlike the Open XML branches,
                    // this path removes every custom property, not just the named one.
                    string tempFolder = Path.GetFullPath(Path.GetTempPath());
                    string tempPath = Path.GetFullPath(Path.Combine(tempFolder, Path.GetFileName(fileName)));
                    // Only the final name segment of fileName is used, and the resolved path must
                    // sit directly inside the temp folder and be longer than the folder path. For
                    // example, "docs/report.doc" becomes tempFolder plus "report.doc". If any
                    // check fails, the incoming stream is returned and nothing is written to disk.
                    if (!tempPath.StartsWith(tempFolder, StringComparison.OrdinalIgnoreCase) || tempPath.Length <= tempFolder.Length || !string.Equals(Path.GetDirectoryName(tempPath).TrimEnd(Path.DirectorySeparatorChar), tempFolder.TrimEnd(Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase))
                    {
                        return stream;
                    }
                    FileStream fileStream = null;
                    bool copied = false;
                    try
                    {
                        // FileMode.Create overwrites an existing temp file of the same name.
                        fileStream = new FileStream(tempPath, FileMode.Create, FileAccess.ReadWrite);
                        CopyStream(stream, fileStream);
                        copied = true;
                    }
                    catch (Exception ex)
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogStripPropertiesFailed(), Strings.LogTempFileWriteFailed(), ex.Message);
                    }
                    finally
                    {
                        // The incoming stream is closed here only when the copy succeeded. From
                        // this point the only usable content is the temp file, and the caller gets
                        // a new memory stream rather than the stream it passed in.
                        if (copied)
                        {
                            stream.Close();
                        }
                        if (fileStream != null)
                        {
                            fileStream.Close();
                            fileStream.Dispose();
                            fileStream = null;
                        }
                    }
                    // When the copy failed, the incoming stream is still open; it is rewound and
                    // returned, and the partial temp file is deleted.
                    if (!copied)
                    {
                        stream.Position = 0L;
                        new FileInfo(tempPath).Delete();
                        return stream;
                    }
                    try
                    {
                        // DSOFile works on a file path rather than a stream, which is why the
                        // content had to be written to disk first.
                        DSOFile.OleDocumentPropertiesClass oleDocumentPropertiesClass = new DSOFile.OleDocumentPropertiesClass();
                        oleDocumentPropertiesClass.Open(tempPath, false, DSOFile.dsoFileOpenOptions.dsoOptionDefault);
                        // Each property is removed separately, so one failing removal is logged
                        // and the loop goes on to the next property.
                        foreach (DSOFile.CustomProperty customProperty in oleDocumentPropertiesClass.CustomProperties)
                        {
                            try
                            {
                                customProperty.Remove();
                            }
                            catch (Exception ex2)
                            {
                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogStripPropertiesFailed(), Strings.LogPropertyRemoveFailed(), ex2.Message);
                            }
                        }
                        // If Save or Open throws, the outer catch here only logs it, and the temp
                        // file is read back as it is, with its properties still in place.
                        oleDocumentPropertiesClass.Save();
                        oleDocumentPropertiesClass.Close(false);
                        oleDocumentPropertiesClass = null;
                    }
                    catch (Exception ex3)
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogStripPropertiesFailed(), Strings.LogPropertySaveFailed(), ex3.Message);
                    }
                    // Captured before the read so the temp file can be deleted after the
                    // FileStream is closed.
                    FileInfo fileInfo = new FileInfo(tempPath);
                    MemoryStream memoryStream = new MemoryStream();
                    try
                    {
                        // If this read fails, the caller still gets the MemoryStream, holding only
                        // the bytes copied before the failure, possibly none.
                        fileStream = new FileStream(tempPath, FileMode.Open, FileAccess.Read, FileShare.Read);
                        CopyStream(fileStream, memoryStream);
                    }
                    catch (Exception ex4)
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogStripPropertiesFailed(), Strings.LogTempFileReadFailed(), ex4.Message);
                    }
                    finally
                    {
                        if (fileStream != null)
                        {
                            fileStream.Close();
                            fileStream.Dispose();
                            fileStream = null;
                        }
                    }
                    // Deletes the temp file whether or not the read-back succeeded.
                    fileInfo.Delete();
                    // Rewinds the new stream so the caller's upload reads it from the start.
                    memoryStream.Position = 0L;
                    return memoryStream;
                }
            }
            catch (Exception ex5)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogStripPropertiesFailed(), ex5.Message);
            }
            // Reached when removal is off or an unhandled exception happened; the stream may not
            // be at position 0.
            return stream;
        }

        /// <summary>
        /// Copies from the source's current position to its end into the target at the target's
        /// current position. Neither stream is rewound or flushed, so callers must position them
        /// first.
        /// </summary>
        private void CopyStream(Stream source, Stream target)
        {
            // The buffer is 2049 * 2 = 4098 bytes, so a 10,000-byte source takes three reads with
            // data (4098, 4098, 1804) and a final read that returns 0.
            byte[] buffer = new byte[2049 * 2];
            // Loops until Read returns 0, so a short read that returns fewer bytes than asked does
            // not end the copy early.
            int read = source.Read(buffer, 0, buffer.Length);
            while (read > 0)
            {
                target.Write(buffer, 0, read);
                read = source.Read(buffer, 0, buffer.Length);
            }
        }

        /// <summary>
        /// Migrates one source folder (or file, in libraries) to the target and then recurses into
        /// its contents and subfolders. It returns false when export fails or when configuration
        /// says to stop before or after the items, and true otherwise, even when an exception was
        /// caught and logged. Per-item state is cleared first because status and URL fields are
        /// shared across calls.
        /// </summary>
        private bool MigrateItem(ExportItem source, string relativePath, ExportItem target, bool overwrite, bool forceMigrate, double progressWeight)
        {
            bool succeeded = true;
            bool created = false;
            ExportItem targetFolder = null;
            // Starts false for each call; it is read later to decide whether the folder's items
            // are migrated.
            listExisted = false;
            // The client object model is used only when web services are not forced and the
            // UseCsomApi option is on.
            target.RequestManager.SetUseCsom(!forceWebServices && ExportConfig.ItemOptions.UseCsomApi);
            sourceUrl = source.GetUrl();
            sourceParentUrl = source.GetParent().GetUrl();
            sourceTitle = source.GetName();
            itemUrl = "";
            targetUrl = "";
            lastMessage = string.Empty;
            try
            {
                // Both filters must pass; if either one rejects the item, the skip or exclusion
                // branches at the end write its status instead.
                if (ShouldMigrateListItem(source.GetList()) && ShouldMigrateFolderItem(source, source.Url, forceMigrate, 1.0))
                {
                    // Resets the progress range to 0 of 1 before the item starts.
                    progressValue = 0.0;
                    progressMaximum = 1.0;
                    UpdateProgress();
                    folderCount++;
                    source.LoadProperties();
                    source.LoadPermissions();
                    // Reuses the root permissions when the item is the source root. For the MOSS
                    // family this needs a GroupResolver; for families 2 and above there is no such
                    // condition. Without a GroupResolver, the MOSS family takes the second branch,
                    // whose family check it may not pass.
                    if (ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate)
                    {
                        if (GroupResolver != null && FieldMappingSource.GetWeb().GetServerInfo().GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.MOSS)
                        {
                            if (source.GetUrl().Equals(FieldMappingSource.GetUrl(), StringComparison.CurrentCultureIgnoreCase))
                            {
                                currentPermissions = rootPermissions;
                            }
                        }
                        else if ((int)FieldMappingSource.GetWeb().GetServerInfo().GetVersionFamily() >= 2 && source.GetUrl().Equals(FieldMappingSource.GetUrl(), StringComparison.CurrentCultureIgnoreCase))
                        {
                            currentPermissions = rootPermissions;
                        }
                    }
                    // Base type 1 takes the ExportFile path with alert and workflow recording;
                    // other base types export file versions when there is a list item, and a plain
                    // file otherwise.
                    if (FieldMappingSource.GetBaseType() != 1)
                    {
                        // On the versions path succeeded stays true, because ExportFileVersions
                        // returns nothing; targetFolder comes only from its out parameter.
                        if (source.GetListItem() != null)
                        {
                            ExportFileVersions(source, source.GetListItem(), target, overwrite, 1.0, out targetFolder);
                        }
                        else
                        {
                            succeeded = ExportFile(source, target, overwrite, out targetFolder, out created);
                        }
                    }
                    else
                    {
                        succeeded = ExportFile(source, target, overwrite, out targetFolder, out created);
                        // Mappings are recorded only when both the source and the exported target
                        // have list items.
                        if (succeeded && source.GetListItem() != null && targetFolder.GetListItem() != null)
                        {
                            // Maps source item id to target item id for later alert migration;
                            // only the first mapping for a source id is kept.
                            if (ExportConfig.SharePointContentOptions.AlertOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.Migrate && alertItemMap != null && !alertItemMap.ContainsKey(source.GetListItem().GetId()))
                            {
                                alertItemMap.Add(source.GetListItem().GetId(), targetFolder.GetListItem().GetId());
                            }
                            // Workflow entries are stored only when workflows are migrated with
                            // conversion, the target item is not already mapped, and the source
                            // has at least one entry.
                            if (ExportConfig.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate && ExportConfig.SharePointContentOptions.WorkflowType != WorkflowConversionOptions.DoNotConvert && workflowEntryMap != null && !workflowEntryMap.ContainsKey(targetFolder.GetListItem()) && ((CollectionBase)source.GetListItem().GetWorkflowEntries()).Count > 0)
                            {
                                // Copies the entries into a new list, so the map holds a list of
                                // its own rather than the source collection.
                                List<PermissionEntry2> entries = new List<PermissionEntry2>();
                                foreach (PermissionEntry2 item in source.GetListItem().GetWorkflowEntries())
                                {
                                    entries.Add(item);
                                }
                                workflowEntryMap.Add(targetFolder.GetListItem(), entries);
                            }
                            // Active workflow names are recorded only when online workflow
                            // migration is on and both source and target webs are the SPO family;
                            // an empty name list is not stored.
                            if (migrateOnlineWorkflows && ExportConfig.SharePointContentOptions.WorkflowOption == Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate && ExportConfig.SharePointContentOptions.WorkflowType != WorkflowConversionOptions.DoNotConvert && source.GetList().GetWeb().GetServerInfo().GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SPO && targetFolder.GetList().GetWeb().GetServerInfo().GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SPO && workflowNameMap != null && !workflowNameMap.ContainsKey(targetFolder.GetListItem()))
                            {
                                List<string> workflowNames = GetItemActiveWorkflowNames(source.GetListItem());
                                if (workflowNames.Count > 0)
                                {
                                    workflowNameMap.Add(targetFolder.GetListItem(), workflowNames);
                                }
                            }
                        }
                    }
                    // Permissions are migrated only after a successful export, when the target
                    // folder is not the list root itself, and when the version family is above 0.
                    if (succeeded && ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate && !targetFolder.GetUrl().Equals(targetFolder.GetList().GetUrl(), StringComparison.CurrentCultureIgnoreCase) && (int)FieldMappingSource.GetWeb().GetServerInfo().GetVersionFamily() > 0)
                    {
                        MigratePermissions((PermissionTarget)source, false, targetFolder.RelativeUrl, targetFolder.GetUrl(), source.GetUrl(), source.HasUniquePermissions());
                    }
                    // Stops here, returning false, on export failure or when content import is
                    // turned off; permissions above have already been handled.
                    if (!succeeded || ExportConfig.FolderOptions.DoNotImportAnyContent)
                    {
                        return false;
                    }
                    // folderMap is rebuilt for each target folder from the site settings, relative
                    // to the folder's URL.
                    folderMap = new Dictionary<string, string>();
                    folderMap = SiteSettings.GetFolderMap(targetFolder.RelativeUrl, targetFolder);
                    // For base type 1, items are migrated when forced, when the list did not
                    // already exist, or when existing workflows are to be migrated; otherwise the
                    // folder is recorded as skipped with status 2.
                    if (FieldMappingSource.GetBaseType() == 1)
                    {
                        if (forceMigrate || !listExisted || ExportConfig.SharePointContentOptions.ExistingWorkflows != ExistingWorkflowOption.DoNotMigrate)
                        {
                            MigrateItems(source, relativePath, targetFolder, progressWeight);
                        }
                        else
                        {
                            // The skipped folder name is collected and reported at once through
                            // WriteItemStatus.
                            skippedFolders.Add(targetFolder.GetName());
                            statusCode = 2;
                            statusText = Strings.SkippedFolderPrefix() + targetFolder.GetName() + Strings.SkippedFolderSuffix();
                            WriteItemStatus();
                        }
                    }
                    else
                    {
                        MigrateLibraryItems(source, relativePath, targetFolder, progressWeight);
                    }
                    // With top-level-only import, subfolders are never visited and the call
                    // returns false after this folder's items.
                    if (ExportConfig.FolderOptions.ImportTopLevelOnly)
                    {
                        return false;
                    }
                    // Recurses into subfolders after this folder's own items have been migrated.
                    MigrateFolders(source, relativePath, targetFolder, progressWeight);
                    // For discussion content types (matched by the content type id prefix) on a
                    // target list with versioning or approval, the list settings are updated after
                    // the children have been migrated.
                    if (source.GetContentType() != null && source.GetContentType().ContentTypeId.StartsWith(Strings.DiscussionContentTypePrefix(), StringComparison.InvariantCultureIgnoreCase) && (targetFolder.GetList().IsVersioningEnabled() || targetFolder.GetList().IsApprovalRequired()))
                    {
                        // requireApproval stays true unless the target list requires approval and
                        // approvalStatus is something other than DoNotMigrate; a list without
                        // required approval is therefore always passed true.
                        bool requireApproval = true;
                        string updateError = string.Empty;
                        if (targetFolder.GetList().IsApprovalRequired())
                        {
                            if (approvalStatus == BankPresentationModeOptions.DoNotMigrate)
                            {
                                requireApproval = true;
                            }
                            else
                            {
                                requireApproval = false;
                            }
                        }
                        // Any error text written to updateError is not checked afterwards.
                        ViewUpdater.UpdateListSettings(targetFolder.GetList(), targetFolder.GetList().GetId(), targetFolder.RelativeUrl, requireApproval, "", ref updateError);
                        updatedFolderUrl = targetFolder.RelativeUrl;
                    }
                    // For source lists with base template 108, dates and folder metadata are
                    // applied only after all children have been migrated.
                    if (source.GetList().GetBaseTemplate() == 108)
                    {
                        ApplyFolderDates(targetFolder, source);
                        ImportDiscussionBoardDate();
                        UpdateFolderMetadata(targetFolder.GetListItem(), true);
                    }
                }
                else if (!string.IsNullOrEmpty(skipReason))
                {
                    // A folder rejected with a known skipReason is reported as skipped (status 2),
                    // with the reason as detail.
                    statusCode = 2;
                    statusText = Strings.SkippedStatus();
                    statusDetail = skipReason;
                    WriteItemStatus();
                }
                else if (string.IsNullOrEmpty(statusText) && !forceMigrate)
                {
                    // Without a reason, a rejected item is reported as excluded only if no status
                    // text was set already and the item was not forced.
                    statusCode = 2;
                    statusText = Strings.ExcludedStatus();
                    WriteItemStatus();
                }
            }
            catch (Exception ex)
            {
                // Failures are only logged with the site, source and target URLs; the method still
                // returns true below.
                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.LogMigrateItemFailed(), ex.Message, FieldMappingSource.GetWeb().GetSiteUrl(), source.GetUrl(), target.GetUrl());
            }
            finally
            {
                // Always ends by setting progress to 1 of 1, even after a failure or an early
                // return.
                progressValue = 0.0;
                progressMaximum = 1.0;
                progressValue = 1.0;
                UpdateProgress();
            }
            // Only the three early returns yield false; a caught exception still returns true.
            return true;
        }

        /// <summary>
        /// Sets the file and folder approval options on the mapping template from the source list's
        /// moderation flag. When moderation is on, approval status is taken from the source and
        /// approver comments are migrated; when it is off, the library's settings apply and
        /// comments are not migrated. Failures are only logged and leave any options already set in
        /// place.
        /// </summary>
        private void ApplyApprovalSettings()
        {
            try
            {
                if (FieldMappingSource.IsModerationEnabled())
                {
                    ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus = Pelvera.XPlica.ContentApprovalStatusOptions.UseSourceValue;
                    ColumnMappingTemplate.MetadataSettings.FileApproverCommentsOption = Pelvera.XPlica.ApproverCommentOptions.Migrate;
                    ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus = Pelvera.XPlica.ContentApprovalStatusOptions.UseSourceValue;
                    ColumnMappingTemplate.MetadataSettings.FolderApproverCommentsOption = Pelvera.XPlica.ApproverCommentOptions.Migrate;
                }
                else
                {
                    ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus = Pelvera.XPlica.ContentApprovalStatusOptions.UseDocumentLibrarySettings;
                    ColumnMappingTemplate.MetadataSettings.FileApproverCommentsOption = Pelvera.XPlica.ApproverCommentOptions.DoNotMigrate;
                    ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus = Pelvera.XPlica.ContentApprovalStatusOptions.UseDocumentLibrarySettings;
                    ColumnMappingTemplate.MetadataSettings.FolderApproverCommentsOption = Pelvera.XPlica.ApproverCommentOptions.DoNotMigrate;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.LogSourceSettings(), Strings.LogApprovalSettingsFailed(), ex.Message);
            }
        }
    }
}
