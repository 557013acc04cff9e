/*
 * Writes one exported document or file version to a file or to a supplied stream, and builds the
 * metadata values that go with it. WriteFile sets the shared per-file fields that the rest of the
 * exporter reads: current path, name, size, status, action and error. On success it also adds the
 * file to the running size and count totals. WriteHeaders adds fixed and settings-dependent
 * columns to the metadata writer before the list's own columns. ApplyFieldValues fills the
 * columnValues entries for one item, and WriteFieldValue formats and writes one such entry. The
 * other helpers each pull one value from an item's property or field tables, logging failures
 * instead of throwing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Web;
using Diagnostics;
using RemoteSiteModel;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        /// <summary>
        /// Returns true only when the export call for a document or version finishes without an
        /// unrecovered exception. fileStatus records the outcome: 1 is a new file, 3 an overwrite
        /// of an existing file, -1 a general failure, -2 access denied while creating a new file,
        /// and -3 any other I/O failure. When targetStream is given, the bytes go to it instead of
        /// to a stream opened on filePath. fileCreated and fileModified are applied as timestamps
        /// only when the source kind is not 1.
        /// </summary>
        private bool WriteFile(string filePath, object exportObject, DateTime fileCreated, DateTime fileModified, Stream targetStream)
        {
            bool result = false;
            Stream fileStream = null;
            BinaryWriter writer = null;
            FileMode fileMode = FileMode.CreateNew;
            Stream bufferStream = null;
            bool isVersion = false;
            DateTime createdDate = DateTime.Now;
            DateTime modifiedDate = DateTime.Now;
            string itemId = string.Empty;
            DocumentRecord document = null;
            ExportFileVersion version = null;
            // Cleared first so a flag left by the previous file cannot carry into this one; only
            // the export attempt below sets it again.
            exportFailed = false;
            try
            {
                try
                {
                    // The type test is exact, so a subclass of either type does not match. A null
                    // object or any other type leaves bufferStream null, so nothing is written and
                    // the method returns false.
                    if (exportObject != null)
                    {
                        if (typeof(DocumentRecord).Equals(exportObject.GetType()))
                        {
                            document = (DocumentRecord)exportObject;
                            // itemId is used only in log messages below, so it stays empty for an
                            // unrecognised object.
                            itemId = document.GetItemId();
                            currentFilePath = filePath;
                            currentFileName = (string)document.GetItemProperties()[StringTable.ReadStringAt3606Len48()];
                            currentFileSize = ToKilobyteCount(Convert.ToInt64(document.GetItemProperties()[StringTable.ReadStringAt1942Len24()]));
                            // currentFileSizeText copies currentFileSize as it is here. It is not
                            // refreshed when the size is recalculated from the written stream
                            // further down.
                            currentFileSizeText = currentFileSize.ToString();
                            // Only source kind 1 reads the document's local created and modified
                            // times. Other kinds leave both locals at DateTime.Now and use the
                            // caller's times instead.
                            if (ExportEnvironment.GetSourceKind() == 1)
                            {
                                createdDate = document.GetCreatedLocal();
                                modifiedDate = document.GetModifiedLocal();
                            }
                            try
                            {
                                // The MemoryStream is only tested for null and closed later, never
                                // written to. A non-null value marks that PrepareFileExport
                                // succeeded and lets the write section run. If preparation throws,
                                // it stays null, the file is skipped, and result stays false with
                                // status -1.
                                PrepareFileExport();
                                bufferStream = new MemoryStream();
                            }
                            catch (Exception ex)
                            {
                                fileStatus = -1;
                                fileError = StringTable.ReadText0602();
                                resultStatus = StringTable.ReadText035();
                                result = false;
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), new object[] { ex.Message, itemId });
                            }
                        }
                        else if (typeof(ExportFileVersion).Equals(exportObject.GetType()))
                        {
                            // isVersion makes a successful write count toward versionCount rather
                            // than the file or item count. The created and modified times read
                            // from the version below are applied to the file only when the source
                            // kind is 1.
                            version = (ExportFileVersion)exportObject;
                            isVersion = true;
                            itemId = version.GetVersionId();
                            currentFilePath = filePath;
                            currentFileName = version.GetLeafName().ToString();
                            currentFileSize = ToKilobyteCount(version.GetVersionSize());
                            currentFileSizeText = currentFileSize.ToString();
                            createdDate = version.GetVersionProperties().GetCreatedLocal();
                            modifiedDate = version.GetVersionModifiedLocal();
                            try
                            {
                                PrepareFileExport();
                                bufferStream = new MemoryStream();
                            }
                            catch (Exception ex)
                            {
                                fileStatus = -1;
                                fileError = StringTable.ReadText0602();
                                resultStatus = StringTable.ReadText035();
                                result = false;
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), new object[] { StringTable.ReadText0622(), ex.Message, itemId });
                            }
                        }
                        else
                        {
                            bufferStream = null;
                        }
                    }
                    if (bufferStream != null)
                    {
                        // An existing file is opened with Truncate and flagged 3, so the outcome
                        // counts as an overwrite. A new file gets CreateNew, status 1, and an
                        // action text chosen by source kind. The mode is used only when no
                        // targetStream is supplied.
                        if (!FileSystemHelpers.FileHelper.FileExists(filePath))
                        {
                            fileMode = FileMode.CreateNew;
                            fileStatus = 1;
                            if (ExportEnvironment.GetSourceKind() == 1)
                            {
                                fileAction = StringTable.ReadText074();
                            }
                            else
                            {
                                fileAction = StringTable.ReadText0632();
                            }
                        }
                        else
                        {
                            fileMode = FileMode.Truncate;
                            fileStatus = 3;
                        }
                        try
                        {
                            try
                            {
                                // A caller's stream is used as is. Like an opened file stream, it
                                // is disposed in the finally block below, so it cannot be written
                                // to after this method returns.
                                if (targetStream != null)
                                {
                                    fileStream = targetStream;
                                    writer = new BinaryWriter(fileStream);
                                }
                                else
                                {
                                    fileStream = FileSystemHelpers.FileHelper.OpenFile(filePath, fileMode);
                                    writer = new BinaryWriter(fileStream);
                                }
                                try
                                {
                                    // At most one of document and version is non-null here,
                                    // because each is set by a different branch of the exact type
                                    // test above.
                                    if (document != null)
                                    {
                                        document.Export(writer, ApplicationProtocolLayerType.HTTP);
                                    }
                                    else if (version != null)
                                    {
                                        version.Export(writer, ApplicationProtocolLayerType.HTTP);
                                    }
                                    // For a document from a source kind other than 1, on a server
                                    // version family newer than Foundation2010, the size comes
                                    // from the written stream length. That length is then stored
                                    // in the item properties, so later readers see the written
                                    // size.
                                    if (document != null && ExportEnvironment.GetSourceKind() != 1 && ExportEnvironment.GetConnection().GetServerInfo().GetVersionFamily() > SPVersionFamily.Foundation2010)
                                    {
                                        // The size is kept in the same unit as the count set from
                                        // the item properties earlier; the properties keep bytes.
                                        currentFileSize = ToKilobyteCount(writer.BaseStream.Length);
                                        // Updates the existing size entry or adds a new one, so
                                        // after a successful write the property holds the stream
                                        // length either way.
                                        if (document.GetItemProperties().ContainsKey(StringTable.ReadStringAt1942Len24()))
                                        {
                                            document.GetItemProperties()[StringTable.ReadStringAt1942Len24()] = writer.BaseStream.Length;
                                        }
                                        else
                                        {
                                            document.GetItemProperties().Add(StringTable.ReadStringAt1942Len24(), writer.BaseStream.Length);
                                        }
                                    }
                                    exportFailed = false;
                                    result = true;
                                }
                                catch (Exception ex)
                                {
                                    result = false;
                                    exportFailed = true;
                                    LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), new object[] { StringTable.ReadText0642(), ex.Message, itemId });
                                    // If the failed export wrote nothing (position still 0), the
                                    // export is tried once more, and success there counts as a
                                    // normal success. If bytes were already written, no retry
                                    // happens: the file is marked failed and result stays false. A
                                    // retry that throws is logged and marked failed as well.
                                    try
                                    {
                                        if (fileStream.Position == 0L)
                                        {
                                            if (document != null)
                                            {
                                                document.Export(writer, ApplicationProtocolLayerType.HTTP);
                                            }
                                            else if (version != null)
                                            {
                                                version.Export(writer, ApplicationProtocolLayerType.HTTP);
                                            }
                                            exportFailed = false;
                                            result = true;
                                        }
                                        else
                                        {
                                            fileStatus = -1;
                                            fileAction = StringTable.ReadText0652();
                                            fileError = StringTable.ReadText0602();
                                            resultStatus = StringTable.ReadText035();
                                        }
                                    }
                                    catch (Exception retryEx)
                                    {
                                        fileStatus = -1;
                                        fileAction = StringTable.ReadText0652();
                                        fileError = StringTable.ReadText0602();
                                        resultStatus = StringTable.ReadText035();
                                        result = false;
                                        exportFailed = true;
                                        LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), new object[] { StringTable.ReadText0662(), retryEx.Message, itemId });
                                    }
                                }
                            }
                            catch (ArgumentException ex)
                            {
                                // These handlers catch failures from opening the file, wrapping
                                // the stream in a writer, or the size update; errors in the export
                                // calls themselves were handled above. PathTooLongException
                                // derives from IOException, so its handler must come before the
                                // IOException handler. Each handler sets a failure status and
                                // error text and logs the path.
                                fileStatus = -1;
                                fileAction = StringTable.ReadText0652();
                                fileError = StringTable.ReadText0672();
                                resultStatus = StringTable.ReadText035();
                                result = false;
                                string message = string.Format(StringTable.ReadText0682(), filePath, ex.Message);
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0692(), message);
                            }
                            catch (PathTooLongException ex)
                            {
                                fileStatus = -1;
                                fileAction = StringTable.ReadText0652();
                                fileError = StringTable.ReadText0702();
                                result = false;
                                resultStatus = StringTable.ReadText035();
                                string message = string.Format(StringTable.ReadText0712(), filePath, ex.Message);
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), message);
                            }
                            catch (UnauthorizedAccessException ex)
                            {
                                // Access denied while creating a new file (status 1) becomes -2.
                                // Denial on an existing file that was to be truncated becomes -1.
                                if (fileStatus == 1)
                                {
                                    fileStatus = -2;
                                }
                                else
                                {
                                    fileStatus = -1;
                                }
                                fileAction = StringTable.ReadText0652();
                                fileError = StringTable.ReadText0722();
                                int errorCode = Marshal.GetHRForException(ex);
                                result = false;
                                resultStatus = StringTable.ReadText035();
                                string message = string.Format(StringTable.ReadText0732(), filePath, errorCode, ex.Message);
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), message);
                            }
                            catch (IOException ex)
                            {
                                // -3 separates the remaining I/O failures from the generic -1. The
                                // HRESULT from Marshal.GetHRForException is logged with the path
                                // and message.
                                fileStatus = -3;
                                fileAction = StringTable.ReadText0652();
                                fileError = StringTable.ReadText0742();
                                int errorCode = Marshal.GetHRForException(ex);
                                result = false;
                                resultStatus = StringTable.ReadText035();
                                string message = string.Format(StringTable.ReadText0752(), filePath, errorCode, ex.Message);
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), message);
                            }
                            catch (OutOfMemoryException ex)
                            {
                                // This handler and the general one below do not set fileAction, so
                                // it keeps the value it had before the write began.
                                fileStatus = -1;
                                fileError = StringTable.ReadText0762();
                                result = false;
                                string message = string.Format(StringTable.ReadText0772(), filePath, ex.Message);
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), message);
                                resultStatus = StringTable.ReadText035();
                            }
                            catch (Exception ex)
                            {
                                fileStatus = -1;
                                fileError = StringTable.ReadText0782();
                                string message = string.Format(StringTable.ReadText0792(), filePath, ex.Message);
                                resultStatus = StringTable.ReadText035();
                                result = false;
                                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), message);
                            }
                        }
                        finally
                        {
                            // Runs after success and failure alike. Only a file whose status is
                            // still 3 gets an action text here: with an empty fileError it is
                            // chosen by source kind, otherwise a different text is used.
                            if (fileStatus == 3)
                            {
                                if (String.IsNullOrEmpty(fileError))
                                {
                                    if (ExportEnvironment.GetSourceKind() == 1)
                                    {
                                        fileAction = StringTable.ReadText073();
                                    }
                                    else
                                    {
                                        fileAction = StringTable.ReadText0802();
                                    }
                                }
                                else
                                {
                                    fileAction = StringTable.ReadText0812();
                                }
                            }
                            // The writer is flushed and closed before the stream is disposed, so
                            // buffered bytes reach the stream first. Clearing both references
                            // makes the checks in the outer finally block skip them.
                            if (writer != null)
                            {
                                writer.Flush();
                                writer.Close();
                                writer = null;
                            }
                            if (fileStream != null)
                            {
                                fileStream.Dispose();
                                fileStream = null;
                            }
                            // Any stream held in FileHelper.CurrentStream is closed and the
                            // reference cleared, so none stays open after this file.
                            if (FileSystemHelpers.FileHelper.CurrentStream != null)
                            {
                                FileSystemHelpers.FileHelper.CurrentStream.Close();
                                FileSystemHelpers.FileHelper.CurrentStream = null;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches exceptions from outside the staged handlers, such as one from the
                    // file existence check, and records a generic failure with status -1.
                    fileStatus = -1;
                    fileError = StringTable.ReadText0782();
                    resultStatus = StringTable.ReadText035();
                    result = false;
                    LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0612(), new object[] { ex.Message, itemId });
                }
            }
            finally
            {
                // Runs on every path. The scratch buffer is released first. Timestamps and totals
                // are then applied only when result is true and packaging is disabled.
                if (bufferStream != null)
                {
                    bufferStream.Close();
                    bufferStream.Dispose();
                    bufferStream = null;
                }
                if (result && !ExportSettings.CompressionSettings.EnablePackaging)
                {
                    // Source kind 1 applies the times read from the document or version. Other
                    // kinds apply the caller's fileCreated and fileModified. Each time is set only
                    // when its Retain option is on.
                    if (ExportEnvironment.GetSourceKind() == 1)
                    {
                        if (ExportSettings.FileOptions.RetainCreatedDate)
                        {
                            FileSystemHelpers.FileHelper.SetCreationTime(filePath, createdDate);
                        }
                        if (ExportSettings.FileOptions.RetainModifiedDate)
                        {
                            FileSystemHelpers.FileHelper.SetLastWriteTime(filePath, modifiedDate);
                        }
                    }
                    else
                    {
                        if (ExportSettings.FileOptions.RetainCreatedDate)
                        {
                            FileSystemHelpers.FileHelper.SetCreationTime(filePath, fileCreated);
                        }
                        if (ExportSettings.FileOptions.RetainModifiedDate)
                        {
                            FileSystemHelpers.FileHelper.SetLastWriteTime(filePath, fileModified);
                        }
                    }
                    if (writer != null)
                    {
                        writer.Flush();
                        writer.Close();
                    }
                    if (fileStream != null)
                    {
                        fileStream.Dispose();
                        fileStream = null;
                    }
                    if (FileSystemHelpers.FileHelper.CurrentStream != null)
                    {
                        FileSystemHelpers.FileHelper.CurrentStream.Dispose();
                        FileSystemHelpers.FileHelper.CurrentStream.Close();
                        FileSystemHelpers.FileHelper.CurrentStream = null;
                    }
                    // A new file (status 1) adds its size to both totals and increments
                    // versionCount, fileCount or itemCount, depending on object kind and source
                    // kind. An overwrite (3) adds the size and increments only overwrittenCount.
                    // Example: a new 40-unit document from a source kind other than 1 adds 40 to
                    // totalSize and to exportedSize, then increments itemCount.
                    switch (fileStatus)
                    {
                        case 1:
                            totalSize += currentFileSize;
                            exportedSize += currentFileSize;
                            if (isVersion)
                            {
                                versionCount++;
                            }
                            else
                            {
                                if (ExportEnvironment.GetSourceKind() == 1)
                                {
                                    fileCount++;
                                }
                                else
                                {
                                    // currentFileName is cleared only here. For versions and for
                                    // source kind 1 it keeps the name of the file just written.
                                    currentFileName = "";
                                    itemCount++;
                                }
                            }
                            break;
                        case 3:
                            totalSize += currentFileSize;
                            exportedSize += currentFileSize;
                            overwrittenCount++;
                            break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Removes filePath if it exists. Any failure from the check or the delete is logged with
        /// the path and not rethrown, so the caller cannot tell whether the file is gone.
        /// </summary>
        private void DeleteExistingFile(string filePath)
        {
            try
            {
                if (FileSystemHelpers.FileHelper.FileExists(filePath))
                {
                    FileSystemHelpers.FileHelper.DeleteFile(filePath);
                }
            }
            catch (Exception e)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0592(), new object[] { filePath, e.Message });
            }
        }

        /// <summary>
        /// Does nothing unless the metadata writer exists and reports ready. Headers are added in a
        /// fixed order, and each returned index is kept in a field. Fields for columns that these
        /// settings do not add keep their earlier values. On failure, the message is stored in
        /// WebUrl and logged, and any headers added before the failure stay in place.
        /// </summary>
        private void WriteHeaders(RemoteSiteModel.ExportContext context)
        {
            if (metadataWriter != null && metadataWriter.IsReady)
            {
                try
                {
                    //Write headers
                    metadataWriter.AlternateHeaders = ExportSettings.AlternateHeaders;
                    // Only this header and the physical file header for source kind 1 pass true as
                    // the third argument; every other header passes false.
                    documentColumn = metadataWriter.AddHeader(StringTable.ReadStringAt29004Len20(), StringTable.ReadStringAt9142Len8(), true);
                    // After the document column, source kind 1 gets at most the physical file
                    // column. Other source kinds get two detail columns, plus a physical file
                    // detail column when ExportPhysicalFile is on.
                    if (ExportSettings.FileOptions.ExportPhysicalFile && context.GetSourceKind() == 1)
                    {
                        physicalFileColumn = metadataWriter.AddHeader(StringTable.ReadPhysicalFileHeaderName(), StringTable.ReadStringAt9142Len8(), true);
                    }
                    if (context.GetSourceKind() != 1)
                    {
                        firstDetailColumn = metadataWriter.AddHeader(StringTable.ReadText0552(), StringTable.ReadStringAt9142Len8(), false);
                        secondDetailColumn = metadataWriter.AddHeader(StringTable.ReadStringAt10534Len18(), StringTable.ReadStringAt9142Len8(), false);
                    }
                    if (ExportSettings.FileOptions.ExportPhysicalFile && context.GetSourceKind() != 1)
                    {
                        physicalFileDetailColumn = metadataWriter.AddHeader(StringTable.ReadText0562(), StringTable.ReadStringAt9142Len8(), false);
                    }
                    statusColumn = metadataWriter.AddHeader(StringTable.ReadText0572(), StringTable.ReadStringAt9142Len8(), false);
                    // createdColumn through modifiedByColumn exist only for column-style metadata
                    // that exports all user-defined columns. The first two use the date type name
                    // and the last two the user type name.
                    if (ExportSettings.Metadata.MetadataType == MetadataTypeOptions.Columns && ExportSettings.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined)
                    {
                        createdColumn = metadataWriter.AddHeader(StringTable.ReadDateHeaderName(), StringTable.ReadDateTypeName(), false);
                        modifiedColumn = metadataWriter.AddHeader(StringTable.ReadStringAt8Len16(), StringTable.ReadDateTypeName(), false);
                        createdByColumn = metadataWriter.AddHeader(StringTable.ReadStringAt7816Len20(), StringTable.ReadUserTypeName(), false);
                        modifiedByColumn = metadataWriter.AddHeader(StringTable.ReadStringAt7354Len22(), StringTable.ReadUserTypeName(), false);
                    }
                    // Permission columns need both the setting and
                    // CurrentFieldInfo.CanExportPermissions(). The inherited-permission column
                    // also requires CreateInheritedColumn.
                    if (ExportSettings.PermissionOptions.ExportPermission && CurrentFieldInfo.CanExportPermissions())
                    {
                        permissionColumn = metadataWriter.AddHeader(StringTable.ReadText0242(), StringTable.ReadStringAt9142Len8(), false);
                        if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            inheritedPermissionColumn = metadataWriter.AddHeader(StringTable.ReadText0252(), StringTable.ReadStringAt9142Len8(), false);
                        }
                    }
                    // The list's own columns always follow every fixed header, in the order
                    // ColumnList.Columns enumerates them.
                    metadataWriter.AddColumnHeaders(ColumnList.Columns.GetEnumerator());
                }
                catch (ApplicationException ap)
                {
                    WebUrl = ap.Message;
                    LogProvider.GetLogger().WriteToLog(StringTable.ReadText0302(), StringTable.ReadText0582(), ap.Message);
                }
                catch (Exception e)
                {
                    WebUrl = e.Message;
                    LogProvider.GetLogger().WriteToLog(StringTable.ReadText0302(), StringTable.ReadText0582(), e.Message);
                }
            }
        }

        /// <summary>
        /// Prefers the first key when present; if its value is null, the result is an empty string.
        /// Otherwise the second key is read, and every occurrence of a fixed text is removed from
        /// its value. A null table or neither key gives an empty string. An exception is logged,
        /// and whatever was read so far is returned.
        /// </summary>
        private string ReadStringValue(Hashtable properties)
        {
            string filename = string.Empty;
            try
            {
                if (properties != null)
                {
                    if (properties.ContainsKey(StringTable.ReadStringAt23068Len32()))
                    {
                        filename = properties[StringTable.ReadStringAt23068Len32()] != null ? properties[StringTable.ReadStringAt23068Len32()].ToString() : "";
                    }
                    else if (properties.Contains(StringTable.ReadStringAt3606Len48()))
                    {
                        filename = properties[StringTable.ReadStringAt3606Len48()] != null ? properties[StringTable.ReadStringAt3606Len48()].ToString() : "";
                        if (!string.IsNullOrEmpty(filename))
                        {
                            filename = filename.Replace(StringTable.ReadText0532(), "");
                        }
                    }
                    else
                    {
                        filename = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0542(), ex.Message);
            }
            finally
            {
                // Setting the parameter to null affects only this method's copy of the reference;
                // the caller's table is unchanged.
                properties = null;
            }
            return filename;
        }

        /// <summary>
        /// Sets modifiedon from the first of two keys that is present and modifiedby from a third
        /// key. A missing key leaves the matching ref argument as the caller passed it. Each value
        /// that parses as a date under the context locale is rewritten with DateTime.ToString in
        /// the current culture. Text that does not parse, including null, is left unchanged.
        /// </summary>
        private void ParseDates(Hashtable properties, RemoteSiteModel.ExportContext context, ref string modifiedby, ref string modifiedon)
        {
            try
            {
                // The culture is built from the context's locale id with user overrides turned off
                // (false), so the parse rules do not depend on this machine's regional settings.
                CultureInfo enUS = new CultureInfo(context.GetLocaleId(), false);

                if (properties != null)
                {
                    if (properties.ContainsKey(StringTable.ReadStringAt8Len16()))
                    {
                        modifiedon = properties[StringTable.ReadStringAt8Len16()] != null ? properties[StringTable.ReadStringAt8Len16()].ToString() : "";
                    }
                    else if (properties.Contains(StringTable.ReadStringAt19548Len40()))
                    {
                        modifiedon = properties[StringTable.ReadStringAt19548Len40()] != null ? properties[StringTable.ReadStringAt19548Len40()].ToString() : "";
                    }

                    if (properties.ContainsKey(StringTable.ReadDateHeaderName()))
                    {
                        modifiedby = properties[StringTable.ReadDateHeaderName()] != null ? properties[StringTable.ReadDateHeaderName()].ToString() : "";
                    }

                    if (modifiedon != string.Empty)
                    {
                        DateTime dateTime = DateTime.Now;
                        // AssumeUniversal without AdjustToUniversal treats a value with no zone as
                        // UTC and returns it converted to local time. Example: under UTC+2, a
                        // stored 10:00 is formatted as 12:00.
                        if (DateTime.TryParse(modifiedon, enUS, DateTimeStyles.AssumeUniversal, out dateTime))
                        {
                            try
                            {
                            }
                            finally
                            {
                                modifiedon = dateTime.ToString();
                            }
                        }
                    }
                    if (modifiedby != string.Empty)
                    {
                        DateTime dateTime = DateTime.Now;
                        if (DateTime.TryParse(modifiedby, enUS, DateTimeStyles.AssumeUniversal, out dateTime))
                        {
                            try
                            {
                            }
                            finally
                            {
                                modifiedby = dateTime.ToString();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0522(), ex.Message);
            }
            finally
            {
                properties = null;
            }
        }

        /// <summary>
        /// For each output, a first key is copied as is when present. Otherwise a second key is
        /// read, and if its value contains a marker text, the login is extracted by
        /// DocumentRecord.ExtractLoginName and replaced with the name the connection resolves for
        /// it. An exception in the first lookup, including resolution, is logged and skips the
        /// second, so modifiedby keeps its incoming value.
        /// </summary>
        private void ResolveUserNames(Hashtable properties, ref string modifiedby, ref string modifiedbyemail)
        {
            try
            {
                if (properties != null)
                {
                    if (properties.ContainsKey(StringTable.ReadStringAt16220Len12()))
                    {
                        modifiedbyemail = properties[StringTable.ReadStringAt16220Len12()] != null ? properties[StringTable.ReadStringAt16220Len12()].ToString() : "";
                    }
                    else if (properties.Contains(StringTable.ReadStringAt15826Len28()))
                    {
                        modifiedbyemail = properties[StringTable.ReadStringAt15826Len28()] != null ? properties[StringTable.ReadStringAt15826Len28()].ToString() : "";
                        if (modifiedbyemail.Contains(StringTable.ReadText114()))
                        {
                            string userName = DocumentRecord.ExtractLoginName(modifiedbyemail);
                            modifiedbyemail = ExportEnvironment.GetConnection().ResolveUserName(userName, UserNameQueryType.AccountName);
                        }
                    }

                    if (properties.ContainsKey(StringTable.ReadStringAt14874Len12()))
                    {
                        modifiedby = properties[StringTable.ReadStringAt14874Len12()] != null ? properties[StringTable.ReadStringAt14874Len12()].ToString() : "";
                    }
                    else if (properties.Contains(StringTable.ReadStringAt14454Len20()))
                    {
                        modifiedby = properties[StringTable.ReadStringAt14454Len20()] != null ? properties[StringTable.ReadStringAt14454Len20()].ToString() : "";
                        if (modifiedby.Contains(StringTable.ReadText114()))
                        {
                            string userName = DocumentRecord.ExtractLoginName(modifiedby);
                            modifiedby = ExportEnvironment.GetConnection().ResolveUserName(userName, UserNameQueryType.AccountName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0512(), ex.Message);
            }
            finally
            {
                properties = null;
            }
        }

        /// <summary>
        /// Reads the same two property keys as ReadStringValue, but checks them in the opposite
        /// order and removes no text. The value is cast to string, so a non-string value throws, is
        /// logged, and gives an empty result. A key present with a null value returns null. A null
        /// item or property table gives an empty string.
        /// </summary>
        private string ReadMetadataValue(ExportItem item)
        {
            string filename = string.Empty;
            try
            {
                if (item != null && item.GetItemProperties() != null)
                {
                    if (item.GetItemProperties().Contains(StringTable.ReadStringAt3606Len48()))
                    {
                        filename = (string)item.GetItemProperties()[StringTable.ReadStringAt3606Len48()];
                    }
                    else if (item.GetItemProperties().ContainsKey(StringTable.ReadStringAt23068Len32()))
                    {
                        filename = (string)item.GetItemProperties()[StringTable.ReadStringAt23068Len32()];
                    }
                    else
                    {
                        filename = string.Empty;
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0502(), ex.Message);
            }
            finally
            {
                item = null;
            }
            return filename;
        }

        /// <summary>
        /// Takes the first of three keys that is present: two in the field values, then one in the
        /// item properties. If none is present, the result is empty. A null item or table, or a
        /// present key with a null value, throws inside the try, is logged, and leaves the empty
        /// default.
        /// </summary>
        private string ReadDisplayText(ExportItem item)
        {
            string filename = string.Empty;
            try
            {
                if (item.GetFieldValues().Contains(StringTable.ReadText0262()))
                {
                    filename = item.GetFieldValues()[StringTable.ReadText0262()].ToString();
                }
                else if (item.GetFieldValues().Contains(StringTable.ReadModifiedFieldKey()))
                {
                    filename = item.GetFieldValues()[StringTable.ReadModifiedFieldKey()].ToString();
                }
                else if (item.GetItemProperties().Contains(StringTable.ReadText0482()))
                {
                    filename = item.GetItemProperties()[StringTable.ReadText0482()].ToString();
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0492(), ex.Message);
            }
            finally
            {
                item = null;
            }
            return filename;
        }

        /// <summary>
        /// Sets DefaultValue on every columnValues entry, one per column in ColumnList, for the
        /// current item. With useItemValues, values come from itemValues by column name. Otherwise
        /// they come from fieldValues by a key derived from the column's canonical type, or null if
        /// that key is absent. Every column must already have an entry; a missing one makes
        /// columnInfo null, and the resulting exception ends the whole loop through the outer
        /// handler.
        /// </summary>
        private void ApplyFieldValues(RemoteSiteModel.ExportContext context, bool useItemValues, Hashtable itemValues, Hashtable fieldValues)
        {
            object value = null;
            string columnName = string.Empty;
            ColumnInfo columnInfo;
            columnInfo = new ColumnInfo();
            StringBuilder errors = new StringBuilder();
            CultureInfo culture = CultureInfo.InvariantCulture;
            try
            {
                // An invalid locale id throws here and goes to the outer handler before any column
                // is processed, leaving columnValues unchanged.
                culture = new CultureInfo(context.GetLocaleId(), false);
                foreach (ColumnDefinition column in ColumnList.Columns)
                {
                    // The fresh ColumnInfo is replaced at once by the stored entry for this
                    // column. That entry is written back to columnValues after its value is set.
                    columnInfo = new ColumnInfo();
                    columnName = column.GetColumnName();
                    columnInfo = (ColumnInfo)columnValues[columnName];
                    // value is reset for each column, so a column with no source gets null rather
                    // than the previous column's value.
                    value = null;
                    if (useItemValues)
                    {
                        try
                        {
                            if (itemValues != null)
                            {
                                value = itemValues[columnName];
                            }
                        }
                        catch (Exception ex)
                        {
                            errors.AppendFormat(StringTable.ReadText0422(), column.GetColumnDisplayName(), ex.Message);
                            LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0432(), new object[] { column.GetColumnDisplayName(), columnName, columnInfo.IsNullable, ex.Message });
                        }
                        finally
                        {
                            // Both the value store and the date handling run in finally, so they
                            // happen even when reading itemValues threw; in that case value is
                            // null and no date handling applies.
                            columnInfo.DefaultValue = value;
                            if (value != null)
                            {
                                // Two source type names count as dates. Lookup dates change only
                                // for server family Foundation2010 with source kind 1. A negative
                                // time-zone bias moves the date a day later, a positive one a day
                                // earlier, and the result is written with the locale's short date
                                // pattern; for example, 1 March with bias -60 becomes 2 March.
                                // Other lookup dates keep their raw value.
                                if (columnInfo.SourceType == StringTable.ReadDateTypeName() || columnInfo.SourceType == StringTable.ReadStringAt5944Len12())
                                {
                                    DateTime dateTime = DateTime.Now;
                                    if (columnInfo.IsLookup)
                                    {
                                        if (context.GetConnection().GetServerInfo().GetVersionFamily() == SPVersionFamily.Foundation2010 && context.GetSourceKind() == 1)
                                        {
                                            if (DateTime.TryParse(columnInfo.DefaultValue.ToString(), culture, DateTimeStyles.None, out dateTime))
                                            {
                                                try
                                                {
                                                    if (context.GetTimeZoneBias() < 0)
                                                    {
                                                        dateTime = dateTime.AddDays(1.0);
                                                    }
                                                    else if (context.GetTimeZoneBias() > 0)
                                                    {
                                                        dateTime = dateTime.AddDays(-1.0);
                                                    }
                                                }
                                                catch (Exception ex)
                                                {
                                                    dateTime = DateTime.Now;
                                                    errors.AppendFormat(StringTable.ReadText0422(), column.GetColumnDisplayName(), ex.Message);
                                                    LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0442(), new object[] { column.GetColumnDisplayName(), columnName, ex.Message });
                                                }
                                                finally
                                                {
                                                    // Because this is in finally, the short-date format
                                                    // is applied even when the shift failed. In that
                                                    // case dateTime was reset to DateTime.Now, so the
                                                    // column shows today's date.
                                                    columnInfo.DefaultValue = dateTime.ToString(culture.DateTimeFormat.ShortDatePattern);
                                                }
                                            }
                                        }
                                    }
                                    else if (DateTime.TryParse(columnInfo.DefaultValue.ToString(), culture, DateTimeStyles.AssumeUniversal, out dateTime))
                                    {
                                        try
                                        {
                                        }
                                        finally
                                        {
                                            columnInfo.DefaultValue = dateTime.ToString();
                                        }
                                    }
                                }
                            }
                            // Written back in every case, including when value is null, so the
                            // entry always holds this item's result for the column.
                            columnValues[columnName] = columnInfo;
                        }
                    }
                    else if (fieldValues != null && fieldValues.ContainsKey(CryptoHelper.FieldNameResolver.GetColumnKey(columnInfo.CanonicalType)))
                    {
                        // Here the value is looked up by a key derived from the column's canonical
                        // type, not by column name.
                        value = fieldValues[CryptoHelper.FieldNameResolver.GetColumnKey(columnInfo.CanonicalType)];
                        columnInfo.DefaultValue = value;
                        try
                        {
                            if (value != null)
                            {
                                // Non-lookup dates on nullable columns try two exact formats from
                                // the string table, then a general parse. The first exact format
                                // adds AdjustToUniversal, so its result stays in UTC, while the
                                // other parses convert to local time; a 10:00 value prints as
                                // 10:00 through the first and as 12:00 under UTC+2 through the
                                // others. Non-nullable columns use only the general parse. Values
                                // that match nothing stay as read.
                                if ((columnInfo.SourceType == StringTable.ReadDateTypeName() || columnInfo.SourceType == StringTable.ReadStringAt5944Len12()) && !columnInfo.IsLookup)
                                {
                                    if (columnInfo.IsNullable)
                                    {
                                        if (!columnInfo.IsLookup)
                                        {
                                            DateTime dateTime1 = DateTime.Now;
                                            if (DateTime.TryParseExact(columnInfo.DefaultValue.ToString(), StringTable.ReadText0452(), culture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dateTime1))
                                            {
                                                columnInfo.DefaultValue = dateTime1.ToString();
                                            }
                                            else if (DateTime.TryParseExact(columnInfo.DefaultValue.ToString(), StringTable.ReadText0462(), culture, DateTimeStyles.AssumeUniversal, out dateTime1))
                                            {
                                                columnInfo.DefaultValue = dateTime1.ToString();
                                            }
                                            else if (DateTime.TryParse(columnInfo.DefaultValue.ToString(), culture, DateTimeStyles.AssumeUniversal, out dateTime1))
                                            {
                                                columnInfo.DefaultValue = dateTime1.ToString();
                                            }
                                        }
                                    }
                                    else
                                    {
                                        DateTime dateTime1 = DateTime.Now;
                                        if (!columnInfo.IsLookup && DateTime.TryParse(columnInfo.DefaultValue.ToString(), culture, DateTimeStyles.AssumeUniversal, out dateTime1))
                                        {
                                            try
                                            {
                                            }
                                            finally
                                            {
                                                columnInfo.DefaultValue = dateTime1.ToString();
                                            }
                                        }
                                    }
                                }
                                else if (value != null && columnInfo.SourceType == StringTable.ReadUserTypeName())
                                {
                                    // A user value containing the marker text is replaced by the
                                    // name resolved for its extracted login. A resolution failure
                                    // is only logged, not added to errors, so the raw value stays
                                    // and the failure does not reach errorSummary.
                                    try
                                    {
                                        if (value.ToString().Contains(StringTable.ReadText114()))
                                        {
                                            string loginName = DocumentRecord.ExtractLoginName(value.ToString());
                                            columnInfo.DefaultValue = ExportEnvironment.GetConnection().ResolveUserName(loginName, UserNameQueryType.AccountName);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0472(), new object[] { column.GetColumnDisplayName(), columnName, ex.Message });
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any other failure in this branch is added to the collected errors
                            // and logged. The finally block still stores the entry.
                            errors.AppendFormat(StringTable.ReadText0422(), column.GetColumnDisplayName(), ex.Message);
                            LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0432(), new object[] { column.GetColumnDisplayName(), columnName, columnInfo.IsNullable, ex.Message });
                        }
                        finally
                        {
                            columnValues[columnName] = columnInfo;
                        }
                    }
                    else
                    {
                        // With no source for this column, the entry's value is set to null, so the
                        // previous item's value does not remain in it.
                        columnInfo.DefaultValue = value;
                        columnValues[columnName] = columnInfo;
                    }
                }
            }
            catch (Exception ex)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText0432(), ex.Message);
            }
            finally
            {
                // Runs even when the outer handler cut the loop short. The last two characters of
                // the collected error text are dropped before it is merged into errorSummary
                // through JoinPath.
                if (errors.Length > 0)
                {
                    errors.Remove(errors.Length - 2, 2);
                    errorSummary = JoinPath(errors.ToString(), errorSummary);
                }
            }
        }

        /// <summary>
        /// Writes one column value, choosing a custom format, then a standard format, then
        /// type-specific handling. Any exception is logged and an empty value is written, so later
        /// columns in that row keep their positions.
        /// </summary>
        private void WriteFieldValue(ColumnInfo columnInfo, ColumnDefinition column)
        {
            try
            {
                // A generic source type is replaced by the column's friendly type, when it has
                // one, before the format lookup and type branches below read it.
                if (string.Equals(columnInfo.SourceType, StringTable.ReadGenericTypeName()))
                {
                    if (!string.IsNullOrEmpty(column.GetFriendlyType()))
                    {
                        columnInfo.SourceType = column.GetFriendlyType();
                    }
                }
                MetadataFormats metadataFormat = null;
                List<MetadataFormats> metadataFormats = ExportSettings.Metadata.MetadataCustomFormats;
                // When custom formats are configured, a custom format matching this column's
                // reference or display name is tried first. Either way, if the lookup gives no
                // format or no customFormat, the standard format for the source type is used.
                if (metadataFormats.Count > 0)
                {
                    metadataFormat = FindCustomMetadataFormat(column.GetColumnRef(), column.GetColumnDisplayName());
                }
                else
                {
                    metadataFormat = FindStandardMetadataFormat(columnInfo.SourceType.ToString());
                }
                if (metadataFormat == null || metadataFormat.customFormat == null)
                {
                    metadataFormat = FindStandardMetadataFormat(columnInfo.SourceType.ToString());
                }
                // When a format with a customFormat is found, its columnName is set and
                // FormatColumnValue receives the value; none of the type branches below runs for
                // this column.
                if (metadataFormat != null && metadataFormat.customFormat != null)
                {
                    metadataFormat.columnName = columnInfo.Name.ToString();
                    FormatColumnValue(columnInfo.SourceType, columnInfo.DefaultValue.ToString(), column, metadataFormat);
                }
                else if (string.Equals(columnInfo.TypeName, StringTable.ReadStringAt4118Len30()) || string.Equals(columnInfo.TypeName, StringTable.ReadStringAt17282Len30()))
                {
                    // Two type names are handled as sizes. A value that parses is passed through
                    // ToKilobyteCount before writing; one that does not parse is written as 0.
                    double priceAmount = 0.0;
                    if (double.TryParse(columnInfo.DefaultValue.ToString(), out priceAmount))
                    {
                        priceAmount = ToKilobyteCount(priceAmount);
                    }
                    metadataWriter.WriteValue(priceAmount.ToString());
                }
                else if (string.Equals(columnInfo.SourceType, StringTable.ReadText0372()))
                {
                    // The stored value is mapped through GetFieldValueByIndex for this column, and
                    // that result is written instead of the raw text.
                    metadataWriter.WriteValue(GetFieldValueByIndex(column, columnInfo.DefaultValue.ToString()));
                }
                else if (string.Equals(columnInfo.SourceType, StringTable.ReadText0382()))
                {
                    string currencySymbol = string.Empty;
                    if (column.GetColumnNode().Attributes[StringTable.ReadText0392()] != null)
                    {
                        string localeCurrencyCode = column.GetColumnNode().Attributes[StringTable.ReadText0392()].Value;
                        // The attribute holds a locale id; its culture supplies the currency
                        // symbol placed before the value. An unknown or non-numeric id leaves the
                        // symbol empty, and the value is still written.
                        try
                        {
                            CultureInfo ci = new CultureInfo(Convert.ToInt32(localeCurrencyCode));
                            currencySymbol = ci.NumberFormat.CurrencySymbol;
                        }
                        catch (Exception)
                        {
                            currencySymbol = string.Empty;
                        }
                    }
                    // The symbol and a separator go in front of the unchanged value. Without the
                    // attribute the symbol is empty, so the value is written with only the
                    // separator before it.
                    metadataWriter.WriteValue(currencySymbol + StringTable.ReadCurrencySeparator() + columnInfo.DefaultValue.ToString());
                }
                else if (string.Equals(columnInfo.SourceType, StringTable.ReadText134()))
                {
                    string orgvalue = string.Empty;
                    // ResolveValue returns a resolved form and may set orgvalue. The resolved form
                    // is written only when orgvalue comes back empty; otherwise the original
                    // stored value is written.
                    string vamlBinary = FieldValueResolver.GetFormatter().ResolveValue(CurrentFieldInfo.GetSiteUrl(), FieldValueResolver, columnInfo.DefaultValue.ToString(), ExportEnvironment, ref orgvalue);

                    if (string.IsNullOrEmpty(orgvalue))
                    {
                        metadataWriter.WriteValue(vamlBinary);
                    }
                    else
                    {
                        metadataWriter.WriteValue(columnInfo.DefaultValue.ToString());
                    }
                }
                else if (string.Equals(columnInfo.SourceType, StringTable.ReadNumberTypeName()))
                {
                    // Percentage columns multiply the parsed number by 100 before formatting, so
                    // 0.25 becomes 25 inside the format string. A value that does not parse
                    // becomes 0.
                    if (column.ShowAsPercentage())
                    {
                        double pct = 0;
                        double.TryParse(columnInfo.DefaultValue.ToString(), out pct);
                        pct = pct * 100;
                        metadataWriter.WriteValue(string.Format(StringTable.ReadText0402(), pct.ToString()));
                    }
                    else
                    {
                        metadataWriter.WriteValue(columnInfo.DefaultValue.ToString());
                    }
                }
                else if (string.Equals(columnInfo.SourceType, StringTable.ReadStringAt43936Len8()))
                {
                    // For this type, list-style writers get HTML-decoded text (for example, &amp;
                    // becomes &). Other writers get the value unchanged.
                    if (metadataWriter.IsList)
                    {
                        metadataWriter.WriteValue(HttpUtility.HtmlDecode(columnInfo.DefaultValue.ToString()));
                    }
                    else
                    {
                        metadataWriter.WriteValue(columnInfo.DefaultValue.ToString());
                    }
                }
                else
                {
                    metadataWriter.WriteValue(columnInfo.DefaultValue.ToString());
                }
            }
            catch (Exception ex)
            {
                // A null DefaultValue also ends up here through its ToString call, so that column
                // is written as an empty value.
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText071(), StringTable.ReadText0412(), ex.Message);
                metadataWriter.WriteValue("");
            }
        }
    }
}
