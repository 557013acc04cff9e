/*
 * Sets up the metadata output file for an export: it picks the column set, creates a writer for
 * the configured format, builds the file name, opens the file to create, append or resume it, and
 * optionally adds permission rows. WriteItemMetadata handles view-based and per-item files, and
 * WriteListMetadata handles one file per list. Both share the exporter's fields (MetadataWriter,
 * ColumnTable, CurrentColumns, Prefix, the Saved* values and the settings objects). Later row
 * writing depends on the writer these calls leave open. TryLoadMetadataRecord supplies resume data
 * from MetadataRecords, and LoadColumnSource rebuilds the column source and column table from the
 * export settings. The two metadata methods catch their errors and store the message in Prefix
 * instead of throwing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using Pelvera.SPListX.Exporting.Model;
using RemoteSiteModel;
using __na4e095aa78f13ad9dfa25156;
using a;
namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Picks the columns from the requested view, or from the settings when there is no view,
        /// then opens a metadata file whose name comes from the configured mask. The item name
        /// feeds the mask in per-file mode, and exportPath becomes the folder when the list path is
        /// used.
        /// </summary>
        private void WriteItemMetadata(DocumentEntry list, System.Guid viewId, string exportPath, string itemName, string parentFolder)
        {
            // The item state goes to the callbacks object, and its ViewName drives both the view
            // token in the file name and the ViewList entry. It stays null until a matching view
            // is found, or becomes empty when the view is missing.
            ItemExportState itemState = new ItemExportState();
            itemState.Owner = this;
            itemState.ViewName = null;
            string metadataFile = "";
            List<MetadataColumn> columns = new List<MetadataColumn>();
            ListViewInformation viewInfo = new ListViewInformation();
            // When exporting a single file, folder or list item, any view id passed in is dropped.
            // These modes then always take the settings-based column path in the final else
            // branch, never a view's fields.
            if (_isFileEntry)
            {
                viewId = System.Guid.Empty;
            }
            else if (_isFolderEntry)
            {
                viewId = System.Guid.Empty;
            }
            else if (_isListItemEntry)
            {
                viewId = System.Guid.Empty;
            }
            // A non-empty id uses that view's fields if the list has the view. Otherwise it falls
            // back to whatever CurrentColumns already holds.
            if (!viewId.Equals(System.Guid.Empty))
            {
                ListViewEntry view = null;
                if (list.GetViews().Contains(viewId))
                {
                    view = list.GetViews().Find(viewId);
                    itemState.ViewName = view.GetTitle();
                    System.Collections.Generic.List<FieldMapping> viewFields = new System.Collections.Generic.List<FieldMapping>();
                    // ColumnTable is rebuilt from scratch and keyed by field name, and the first
                    // field with a name wins. The local columns list gets every field. For view
                    // fields A, B, A, ColumnTable ends with 2 entries but columns has 3.
                    ColumnTable = new System.Collections.Hashtable();
                    foreach (FieldMapping field in view.GetFields())
                    {
                        viewFields.Add(field);
                        if (!ColumnTable.Contains(field.GetName()))
                        {
                            ColumnTable.Add(field.GetName(), new ColumnEntry(field));
                        }
                        columns.Add(new MetadataColumn(field));
                    }
                    // CurrentColumns is replaced by a source built from exactly the view's fields,
                    // so later column resolution sees only those fields.
                    CurrentColumns = new ColumnSource(list, viewFields.AsReadOnly());
                }
                else
                {
                    // The view id is not on the list. The naming convention in the shared settings
                    // is switched to the file name mask, and this change stays for later calls.
                    // ViewName becomes empty, and columns stays empty, so the ViewList entry has
                    // no available columns.
                    ExportSettings.Metadata.MetadataFileNameMaskSelection = MetadataOptions.MetadataFileNameConventions.UseFileNameMask;
                    itemState.ViewName = string.Empty;
                    ColumnTable = new System.Collections.Hashtable();
                    foreach (FieldMapping field in CurrentColumns.Fields)
                    {
                        if (!ColumnTable.Contains(field.GetName()))
                        {
                            ColumnTable.Add(field.GetName(), new ColumnEntry(field));
                        }
                    }
                    // Adds one extra list field looked up by a fixed name if it exists and is not
                    // already present. A failure in this lookup is only logged and the method goes
                    // on.
                    try
                    {
                        FieldMapping extraField = list.GetFields().Find(ExportStrings.aoh());
                        if (extraField != null && !ColumnTable.Contains(extraField.GetName()))
                        {
                            ColumnTable.Add(extraField.GetName(), new ColumnEntry(extraField));
                        }
                    }
                    catch (Exception exp)
                    {
                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.aon(), ExportStrings.blf(), exp.Message);
                    }
                }
            }
            else
            {
                // Passing reset false skips ResetExportState, but LoadColumnSource still closes
                // the current MetadataWriter and disposes CurrentColumns before building a new one
                // from the settings. Note that it is given CurrentList, not the list parameter.
                LoadColumnSource(CurrentList, ref CurrentColumns, false);
                // The table is rebuilt here whatever LoadColumnSource did, so ColumnTable always
                // reflects CurrentColumns, even when the settings ask for no columns.
                ColumnTable = new System.Collections.Hashtable();
                foreach (FieldMapping field in CurrentColumns.Fields)
                {
                    if (!ColumnTable.Contains(field.GetName()))
                    {
                        ColumnTable.Add(field.GetName(), new ColumnEntry(field));
                    }
                    columns.Add(new MetadataColumn(field));
                }
            }
            // Everything below runs only when metadata files are enabled. The column selection
            // above happens in either case.
            if (ExportSettings.Metadata.CreateMetadataFile)
            {
                try
                {

                    // Writes into the shared settings, so the metadata folder set here stays in
                    // effect for later calls until something sets it again.
                    if (ExportSettings.Metadata.UseListPathForMetadata)
                    {
                        ExportSettings.Metadata.MetadataFileExportPath = exportPath;
                    }



                    // In per-file mode the previous item's writer is closed before the name and
                    // folder for this item are worked out.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && MetadataWriter != null)
                    {
                        MetadataWriter.Close();
                        MetadataWriter = null;
                    }



                    // Without physical files, a metadata folder under ListExportPath named after
                    // the sanitized list title takes the place of the exportPath set just above.
                    if (!ExportSettings.FileOptions.ExportPhysicalFile && ExportSettings.Metadata.CreateMetadataFile && ExportSettings.Metadata.UseListPathForMetadata)
                    {
                        ExportSettings.Metadata.MetadataFileExportPath = System.IO.Path.Combine(ListExportPath, SanitizeFileName2(list.GetTitle()));
                    }
                    // The folder is created only when CreateUnavailableFolder allows it. Otherwise
                    // the check below fails and Prefix gets a fixed message.
                    if (!DirectoryHelper.Exists(ExportSettings.Metadata.MetadataFileExportPath) && ExportSettings.Metadata.CreateUnavailableFolder)
                    {
                        DirectoryHelper.Create(ExportSettings.Metadata.MetadataFileExportPath);
                    }


                    if (DirectoryHelper.Exists(ExportSettings.Metadata.MetadataFileExportPath))
                    {
                        if (MetadataWriter != null)
                        {
                            MetadataWriter.Close();
                            MetadataWriter = null;
                        }


                        try
                        {
                            // The callbacks object carries the item state and the final file name
                            // to the membership-file task started below.
                            ExportCallbacks callbacks = new ExportCallbacks();
                            callbacks.State = itemState;
                            // The writer class depends on the format. XLSX uses the plain writer
                            // only when OutputMode equals one particular value and search
                            // buffering is off; every other case uses the buffered writer. A
                            // format value outside these four leaves MetadataWriter null, so the
                            // Open call below throws and the inner catch stores the message in
                            // Prefix.
                            switch (ExportSettings.Metadata.MetadataFileFormat)
                            {
                                case MetadataOptions.MetadataFileType.CSV:
                                    MetadataWriter = new CsvMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XLSX:
                                    if (OutputMode == ExportStrings.й() && !ExportSettings.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        MetadataWriter = new XlsxMetadataWriter(this);
                                    }
                                    else
                                    {
                                        MetadataWriter = new BufferedXlsxMetadataWriter(this);
                                    }
                                    break;
                                case MetadataOptions.MetadataFileType.XML:
                                    MetadataWriter = new XmlMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XMLDTD:
                                    MetadataWriter = new XmlDtdMetadataWriter(this);
                                    break;
                            }




                            callbacks.FileName = string.Empty;

                            string ext = string.Empty;
                            // There are three naming routes: a per-file mask with item, list,
                            // date, prefix, suffix, extension and view tokens; a general mask with
                            // list, date, view and sequence tokens; and a default built from the
                            // list title and, if present, the view name.
                            if (!String.IsNullOrEmpty(ExportSettings.Metadata.MetadataFileName) && ExportSettings.Metadata.CreateMetadataForEachFile)
                            {
                                callbacks.FileName = ExportSettings.Metadata.MetadataFileName;
                                ext = string.Empty;
                                // The item token takes ErrorMessage while IsExporting is set.
                                // Otherwise it takes the item name, which may first lose its
                                // extension.
                                if (callbacks.FileName.Contains(ExportStrings.blg()))
                                {
                                    if (IsExporting)
                                    {
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blg(), ErrorMessage);
                                    }
                                    else
                                    {
                                        // When the mask also has the extension token, the item
                                        // name is split at its last dot. For "report.docx",
                                        // itemName becomes "report" and ext becomes
                                        // ExportStrings.aoy() followed by "docx", so the extension
                                        // can be placed wherever that token sits.
                                        if (itemName.Contains(ExportStrings.aoy()) && callbacks.FileName.Contains(ExportStrings.ajb()))
                                        {
                                            int sp = itemName.LastIndexOf('.');
                                            string baseName = itemName.Substring(0, sp);
                                            ext = string.Concat(ExportStrings.aoy(), itemName.Substring(sp + 1));
                                            itemName = baseName;
                                        }
                                        else if (itemName.Contains(ExportStrings.aoy()) && !callbacks.FileName.Contains(ExportStrings.ajb()))
                                        {
                                            int sp = itemName.LastIndexOf('.');
                                            itemName = itemName.Substring(0, sp);
                                        }
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blg(), itemName);
                                    }
                                }
                                // Each Replace leaves the name unchanged when its token is
                                // missing, so a mask can use any subset of the tokens. The two
                                // date tokens use DateTime.Now at this moment, so two calls can
                                // produce different names.
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.β(), list.GetId().ToString());
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blh(), System.DateTime.Now.ToString(ExportStrings.Χ()));
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bli(), System.DateTime.Now.ToString(ExportStrings.Τ()));
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blj(), OutputPrefix);
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blk(), SanitizeFileName2(list.GetTitle()));
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bll(), OutputSuffix);
                                // ext is empty unless the item name was split above, so this token
                                // then disappears.
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blm(), ext);
                                // The view token becomes the sanitized view name. In single-entry
                                // modes it becomes a fixed substitute, and otherwise it is
                                // removed.
                                if (!string.IsNullOrEmpty(callbacks.State.ViewName))
                                {
                                    callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), SanitizeFileName2(callbacks.State.ViewName));
                                }
                                else
                                {
                                    if (_isFileEntry || _isFolderEntry || _isListItemEntry)
                                    {
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), ExportStrings.blo());
                                    }
                                    else
                                    {
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), string.Empty);
                                    }
                                }
                            }
                            else if (!string.IsNullOrEmpty(ExportSettings.Metadata.MetadataFileName))
                            {
                                callbacks.FileName = ExportSettings.Metadata.MetadataFileName;
                                // The list title goes in unsanitized here; the whole name is
                                // sanitized once at the end of naming.
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blk(), list.GetTitle());
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.β(), list.GetId().ToString());
                                if (!string.IsNullOrEmpty(callbacks.State.ViewName))
                                {
                                    callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), SanitizeFileName2(callbacks.State.ViewName));
                                }
                                else
                                {
                                    if (_isFileEntry || _isFolderEntry || _isListItemEntry)
                                    {
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), ExportStrings.blo());
                                    }
                                    else
                                    {
                                        callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bln(), string.Empty);
                                    }
                                }
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blh(), System.DateTime.Now.ToString(ExportStrings.Χ()));
                                callbacks.FileName = callbacks.FileName.Replace(ExportStrings.bli(), System.DateTime.Now.ToString(ExportStrings.Τ()));
                                // The sequence token is first swapped for an intermediate marker.
                                // Numbers from 1 upward then fill the marker until no file exists
                                // at the resulting path. If numbers 1 and 2 are already taken, the
                                // name ends with 3.
                                if (callbacks.FileName.Contains(ExportStrings.blp()))
                                {
                                    int sequenceno = 1;
                                    callbacks.FileName = callbacks.FileName.Replace(ExportStrings.blp(), ExportStrings.ά());
                                    string candidate = callbacks.FileName.Replace(ExportStrings.ά(), sequenceno.ToString());
                                    string candidatePath = string.Format(ExportStrings.л(), ExportSettings.Metadata.MetadataFileExportPath, SanitizeFileName2(candidate), ExportSettings.Metadata.MetadataFileFormat);
                                    while (FileHelper.Exists(candidatePath))
                                    {
                                        sequenceno++;
                                        candidate = callbacks.FileName.Replace(ExportStrings.ά(), sequenceno.ToString());
                                        candidatePath = string.Format(ExportStrings.л(), ExportSettings.Metadata.MetadataFileExportPath, SanitizeFileName2(candidate), ExportSettings.Metadata.MetadataFileFormat);
                                    }

                                    // The unsanitized candidate is kept, and the sanitizing call
                                    // after the branches produces the same text the existence
                                    // check used.
                                    callbacks.FileName = candidate;
                                }
                            }
                            else if (!string.IsNullOrEmpty(callbacks.State.ViewName))
                            {
                                // With no mask configured, the name comes from a format with the
                                // list title and the sanitized view name, or from the list title
                                // alone below.
                                callbacks.FileName = string.Format(ExportStrings.anj(), list.GetTitle(), SanitizeFileName2(callbacks.State.ViewName));
                            }
                            else
                            {
                                callbacks.FileName = string.Format(ExportStrings.bky(), list.GetTitle());
                            }
                            // Applies to all naming routes, so tokens filled with raw titles or
                            // item names are cleaned before the path is built.
                            callbacks.FileName = SanitizeFileName2(callbacks.FileName);
                            // Parallel.Invoke with a single action blocks until that action
                            // finishes, so the membership task is complete before the metadata
                            // file is opened. Licensed runs use RunPrimary and others
                            // RunSecondary, and lists already recorded in Errors are skipped.
                            if (ExportSettings.PermissionOptions.CreateMembersipFile && ExportSettings.PermissionOptions.ExportPermission)
                            {
                                if (!Errors.Contains(list.GetId().ToString()))
                                {
                                    if (ExportLicense.IsLicensed())
                                    {
                                        Parallel.Invoke(callbacks.RunPrimary);
                                    }
                                    else
                                    {
                                        Parallel.Invoke(callbacks.RunSecondary);
                                    }
                                }
                            }

                            // The full path comes from a format of the folder, the name and the
                            // format enum value. It is used only for the existence check below,
                            // while the writer receives the folder and name separately.
                            metadataFile = string.Format(ExportStrings.л(), ExportSettings.Metadata.MetadataFileExportPath, callbacks.FileName, ExportSettings.Metadata.MetadataFileFormat);
                            // An existing file is appended to when appending is enabled or this is
                            // a continued run. Otherwise the file is opened in CreateNew mode.
                            if ((ExportSettings.Metadata.AppendMetadataFile || IsContinuedRun) && File.Exists(metadataFile))
                            {
                                // When the existing file is appended to, columns are resolved with
                                // IsContinuedRun, and the writer's final flag is the opposite of
                                // IsContinuedRun. The row counter is not reset in this branch.
                                MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, callbacks.FileName, list.GetTitle(), FileMode.Append, true, ExportSettings.GetOutputMode(), !IsContinuedRun);
                                ResolveExportColumns(list, IsContinuedRun);
                                if (ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    // XML formats also get a separate document built from
                                    // CurrentColumns.Columns and saved under the same folder and
                                    // name.
                                    XmlDocumentWriter xmlWriter = new XmlDocumentWriter(CurrentColumns.Columns, ExportSettings.Metadata.MetadataFileExportPath, callbacks.FileName);
                                    xmlWriter.Build();
                                    xmlWriter.Save();
                                }
                            }
                            else
                            {
                                // A new file always starts at row 1, both on the writer and in
                                // SavedRowNumber, so a later resume of this file begins from the
                                // first row.
                                MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, callbacks.FileName, list.GetTitle(), FileMode.CreateNew, true, ExportSettings.GetOutputMode(), false);
                                MetadataWriter.RowNumber = 1;
                                SavedRowNumber = 1;
                                ResolveExportColumns(list, true);
                                string fld = null;
                                CurrentMetadataFile = MetadataWriter.FileName;
                                // The folder part is the text after the first occurrence of one
                                // separator token, cut at the last occurrence of another. If the
                                // first token is missing, IndexOf returns -1, the start becomes 0,
                                // and the whole path is kept.
                                if (!string.IsNullOrEmpty(CurrentFolderPath))
                                {
                                    fld = CurrentFolderPath.Substring(CurrentFolderPath.IndexOf(ExportStrings.ώ()) + 1);
                                    int sqpos = fld.LastIndexOf(ExportStrings.bla());
                                    if (sqpos > -1)
                                    {
                                        fld = fld.Remove(sqpos);
                                    }
                                }
                                // UpsertRecord is given the list URL, the writer's file name, the
                                // built name, the view id and the folder part. This happens only
                                // for newly created files, not appended ones.
                                UpsertRecord(list.GetUrl(), MetadataWriter.FileName, callbacks.FileName, viewId, fld);
                                if (ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    XmlDocumentWriter xmlWriter = new XmlDocumentWriter(CurrentColumns.Columns, ExportSettings.Metadata.MetadataFileExportPath, callbacks.FileName);
                                    xmlWriter.Build();
                                    xmlWriter.Save();
                                }
                            }
                            LastMetadataFile = MetadataWriter.FileName;
                            viewInfo.AvailableColumns = columns;
                            viewInfo.MetadataPath = MetadataWriter.FileName;
                            viewInfo.ViewName = (callbacks.State.ViewName == null ? string.Empty : callbacks.State.ViewName);
                            // The view is added to ViewList only if no existing entry satisfies
                            // the item state's MatchesViewName predicate, so repeated calls for
                            // one view add a single entry.
                            if (!ViewList.Exists(new Predicate<ListViewInformation>(callbacks.State.MatchesViewName)))
                            {
                                ViewList.Add(viewInfo);
                            }
                            // The file is counted on every call, including when the same file was
                            // appended to again.
                            MetadataFiles.Add(MetadataWriter.FileName);
                            MetadataFileCount++;
                            // Prefix is set to success before the permission rows are written;
                            // ExportPermissions logs its own errors and leaves Prefix alone.
                            Prefix = SuccessMessage;
                            // Permission rows go into this same metadata file unless the list is
                            // in Errors or its URL ends with a fixed suffix. Unlicensed runs that
                            // ask for permissions store a text built around the license's
                            // permission limit in TimeZoneId.
                            if (ExportSettings.PermissionOptions.ExportPermission && !Errors.Contains(list.GetId().ToString()) && !list.GetUrl().EndsWith(ExportStrings.bkc()))
                            {
                                ExportPermissions(list);
                            }
                            else if (!ExportLicense.IsLicensed() && ExportSettings.PermissionOptions.ExportPermission)
                            {
                                TimeZoneId = string.Concat(ExportStrings.blb(), ExportLicense.GetLicense().GetPermissionLimit().ToString(), ExportStrings.blc());
                            }
                        }
                        catch (Exception exp)
                        {
                            // Failures in creating, naming or opening the writer end up only in
                            // Prefix and are not logged. The outer catch below also logs, along
                            // with the metadata folder.
                            Prefix = exp.Message;
                        }
                    }
                    else
                    {
                        Prefix = ExportStrings.bld();
                    }
                }
                catch (Exception exp)
                {

                    Prefix = exp.Message;
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bks(), ExportStrings.ble(), ExportSettings.Metadata.MetadataFileExportPath, exp.Message);
                }
            }
        }
        /// <summary>
        /// Opens one metadata file for a whole list. It is named from the item name in per-file
        /// mode, or from the list title and id. An existing file is first resumed from a saved
        /// record, then appended to or overwritten as the settings allow; otherwise a new file is
        /// created. ViewList is then cleared.
        /// </summary>
        private void WriteListMetadata(DocumentEntry list, string itemName)
        {
            string metadataFile = "";
            if (ExportSettings.Metadata.CreateMetadataFile)
            {
                try
                {
                    if (ExportSettings.Metadata.UseListPathForMetadata)
                    {
                        // The list-level file goes to ListExportPath, and this change to the
                        // shared settings stays for later calls.
                        ExportSettings.Metadata.MetadataFileExportPath = ListExportPath;
                    }


                    if (!DirectoryHelper.Exists(ExportSettings.Metadata.MetadataFileExportPath) && ExportSettings.Metadata.CreateUnavailableFolder)
                    {
                        DirectoryHelper.Create(ExportSettings.Metadata.MetadataFileExportPath);
                    }


                    if (DirectoryHelper.Exists(ExportSettings.Metadata.MetadataFileExportPath))
                    {
                        if (MetadataWriter != null)
                        {
                            MetadataWriter.Close();
                            MetadataWriter = null;
                        }


                        try
                        {
                            // The list state plays the role the item state plays above: it holds
                            // the file name and starts the membership task, but it has no view
                            // name.
                            ListExportState listState = new ListExportState();
                            listState.Owner = this;
                            switch (ExportSettings.Metadata.MetadataFileFormat)
                            {
                                case MetadataOptions.MetadataFileType.CSV:
                                    MetadataWriter = new CsvMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XLSX:
                                    if (OutputMode == ExportStrings.й() && !ExportSettings.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        MetadataWriter = new XlsxMetadataWriter(this);
                                    }
                                    else
                                    {
                                        MetadataWriter = new BufferedXlsxMetadataWriter(this);
                                    }
                                    break;
                                case MetadataOptions.MetadataFileType.XML:
                                    MetadataWriter = new XmlMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XMLDTD:
                                    MetadataWriter = new XmlDtdMetadataWriter(this);
                                    break;
                            }




                            listState.FileName = string.Empty;
                            if (ExportSettings.Metadata.CreateMetadataForEachFile && !string.IsNullOrEmpty(itemName))
                            {
                                // An empty itemName falls through to the title-and-id name even in
                                // per-file mode.
                                listState.FileName = string.Format(ExportStrings.bky(), SanitizeFileName2(itemName));
                            }
                            else
                            {
                                listState.FileName = string.Format(ExportStrings.bkz(), list.GetTitle(), list.GetId().ToString());
                            }
                            listState.FileName = SanitizeFileName2(listState.FileName);
                            if (ExportSettings.PermissionOptions.CreateMembersipFile && ExportSettings.PermissionOptions.ExportPermission)
                            {
                                if (!Errors.Contains(list.GetId().ToString()))
                                {
                                    if (ExportLicense.IsLicensed())
                                    {
                                        Parallel.Invoke(listState.RunPrimary);
                                    }
                                    else
                                    {
                                        Parallel.Invoke(listState.RunSecondary);
                                    }
                                }
                            }


                            metadataFile = string.Format(ExportStrings.л(), ExportSettings.Metadata.MetadataFileExportPath, listState.FileName, ExportSettings.Metadata.MetadataFileFormat);
                            // With an existing file, a matching resume record wins over the append
                            // and overwrite settings.
                            if (File.Exists(metadataFile))
                            {
                                if (TryLoadMetadataRecord(list.GetUrl(), Guid.Empty, metadataFile))
                                {
                                    // The saved row number must be set before Open, and Open uses
                                    // the saved name and output mode instead of the name built
                                    // above.
                                    MetadataWriter.RowNumber = SavedRowNumber;
                                    MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, SavedMetadataName, list.GetTitle(), FileMode.Open, true, SavedOutputMode, false);
                                    ResolveExportColumns(list, true);
                                }
                                else
                                {
                                    // Append takes precedence over overwrite. With neither set, no
                                    // Open call happens in this branch, but the record and XML
                                    // steps below still run.
                                    if (ExportSettings.Metadata.AppendMetadataFile)
                                    {
                                        MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, listState.FileName, list.GetTitle(), FileMode.Append, true, OutputMode, false);
                                        ResolveExportColumns(list, true);
                                    }
                                    else
                                    {
                                        if (ExportSettings.Metadata.OverwriteMetadataFile)
                                        {
                                            MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, listState.FileName, list.GetTitle(), FileMode.CreateNew, true, OutputMode, false);
                                            ResolveExportColumns(list, true);
                                        }
                                    }

                                    string fld = null;
                                    // Unlike the item-level path, the current file text here has a
                                    // fixed token and OutputPrefix appended.
                                    CurrentMetadataFile = MetadataWriter.FileName + ExportStrings.amr() + OutputPrefix;
                                    if (!string.IsNullOrEmpty(CurrentFolderPath))
                                    {
                                        fld = CurrentFolderPath.Substring(CurrentFolderPath.IndexOf(ExportStrings.ώ()) + 1);
                                        int sqpos = fld.LastIndexOf(ExportStrings.bla());
                                        if (sqpos > -1)
                                        {
                                            fld = fld.Remove(sqpos);
                                        }
                                    }
                                    UpsertRecord(list.GetUrl(), MetadataWriter.FileName, listState.FileName, Guid.Empty, fld);
                                    if (ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                    {
                                        XmlDocumentWriter xmlWriter = new XmlDocumentWriter(CurrentColumns.Columns, ExportSettings.Metadata.MetadataFileExportPath, listState.FileName);
                                        xmlWriter.Build();
                                        xmlWriter.Save();
                                    }
                                }
                            }
                            else
                            {
                                // A file that does not exist yet is always created, and the same
                                // record and XML steps follow as in the branch above.
                                MetadataWriter.Open(ExportSettings.Metadata.MetadataFileExportPath, listState.FileName, list.GetTitle(), FileMode.CreateNew, true, OutputMode, false);
                                ResolveExportColumns(list, true);
                                string fld = null;
                                CurrentMetadataFile = MetadataWriter.FileName + ExportStrings.amr() + OutputPrefix;
                                if (!string.IsNullOrEmpty(CurrentFolderPath))
                                {
                                    fld = CurrentFolderPath.Substring(CurrentFolderPath.IndexOf(ExportStrings.ώ()) + 1);
                                    int sqpos = fld.LastIndexOf(ExportStrings.bla());
                                    if (sqpos > -1)
                                    {
                                        fld = fld.Remove(sqpos);
                                    }
                                }
                                UpsertRecord(list.GetUrl(), MetadataWriter.FileName, listState.FileName, Guid.Empty, fld);
                                if (ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XML || ExportSettings.Metadata.MetadataFileFormat == MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    XmlDocumentWriter xmlWriter = new XmlDocumentWriter(CurrentColumns.Columns, ExportSettings.Metadata.MetadataFileExportPath, listState.FileName);
                                    xmlWriter.Build();
                                    xmlWriter.Save();
                                }
                            }



                            LastMetadataFile = MetadataWriter.FileName;
                            // The list-level file ends the per-view bookkeeping, so ViewList
                            // starts empty for whatever is exported next.
                            ViewList = new List<ListViewInformation>();


                            MetadataFileCount++;
                            Prefix = SuccessMessage;
                            if (ExportSettings.PermissionOptions.ExportPermission && !Errors.Contains(list.GetId().ToString()) && !list.GetUrl().EndsWith(ExportStrings.bkc()))
                            {
                                ExportPermissions(list);
                            }
                            else if (!ExportLicense.IsLicensed() && ExportSettings.PermissionOptions.ExportPermission)
                            {
                                TimeZoneId = string.Concat(ExportStrings.blb(), ExportLicense.GetLicense().GetPermissionLimit().ToString(), ExportStrings.blc());
                            }


                        }
                        catch (Exception exp)
                        {
                            Prefix = exp.Message;
                        }
                    }
                    else
                    {
                        Prefix = ExportStrings.bld();
                    }
                }
                catch (Exception exp)
                {
                    Prefix = exp.Message;
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bks(), ExportStrings.ble(), ExportSettings.Metadata.MetadataFileExportPath, exp.Message);
                }
            }
        }
        /// <summary>
        /// Writes up to two rows into the open metadata file, one for the site and one for the
        /// list, each with URL, export path, permission text and optionally an inherited flag.
        /// MetadataWriter must already be open. The permission key comes from CurrentList, not from
        /// the list argument.
        /// </summary>
        private void ExportPermissions(DocumentEntry list)
        {
            try
            {
                string permissionKey = CurrentList.GetPermissionKey().ToString();
                if (ExportSettings.PermissionOptions.ExportSitePermissions)
                {
                    // The site row uses the URL of the list's web. The two GetPermissionText calls
                    // differ only in the two flags passed.
                    MetadataWriter.SetValue(UrlColumn, list.GetWeb().GetUrl().ToString());
                    MetadataWriter.SetValue(PathColumn, ListExportPath);
                    MetadataWriter.SetValue(PermissionColumn, GetPermissionText(true, false, list));
                    if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        // Both rows take the same inherited value from
                        // siteandlistuniqueRoleAssignment.
                        if (siteandlistuniqueRoleAssignment)
                        {
                            MetadataWriter.SetValue(InheritedColumn, ExportStrings.bft());
                        }
                        else
                        {
                            MetadataWriter.SetValue(InheritedColumn, ExportStrings.bfu());
                        }
                    }
                    // The second argument is true when physical files are not exported.
                    MetadataWriter.WritePermissions(permissionKey, !ExportSettings.FileOptions.ExportPhysicalFile);
                    MetadataWriter.WriteRow();
                    // Permission and inherited values are cleared after each row so they do not
                    // carry into the next row written. URL and path are simply overwritten by the
                    // next row.
                    MetadataWriter.SetValue(PermissionColumn, "");
                    MetadataWriter.SetValue(InheritedColumn, "");
                }
                if (ExportSettings.PermissionOptions.ExportListPermissions)
                {
                    MetadataWriter.SetValue(UrlColumn, list.GetUrl());
                    MetadataWriter.SetValue(PathColumn, ListExportPath);
                    MetadataWriter.SetValue(PermissionColumn, GetPermissionText(false, true, list));
                    if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        if (siteandlistuniqueRoleAssignment)
                        {
                            MetadataWriter.SetValue(InheritedColumn, ExportStrings.bft());
                        }
                        else
                        {
                            MetadataWriter.SetValue(InheritedColumn, ExportStrings.bfu());
                        }
                    }
                    MetadataWriter.WritePermissions(permissionKey, !ExportSettings.FileOptions.ExportPhysicalFile);
                    MetadataWriter.WriteRow();
                    MetadataWriter.SetValue(PermissionColumn, "");
                    MetadataWriter.SetValue(InheritedColumn, "");
                }
            }
            catch (Exception exp)
            {
                // Any failure is logged and not rethrown; rows written before the failure stay in
                // the file.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bkx(), exp.Message);
            }
        }
        /// <summary>
        /// Finds a saved record for a list, view id and file path in MetadataRecords. On a hit it
        /// fills SavedMetadataName, SavedOutputMode and SavedRowNumber for a resumed Open and
        /// returns true. An empty table, no match, or an exception returns false.
        /// </summary>
        private bool TryLoadMetadataRecord(string listUrl, Guid viewId, string metadataFile)
        {
            bool found = false;
            try
            {
                if (MetadataRecords.Rows.Count > 0)
                {
                    // DataRowCollection.Find with an object array searches the table's primary
                    // key, so the key must be these three columns in this order. Without a primary
                    // key, Find throws and the outer catch logs and returns false.
                    DataRow row = MetadataRecords.Rows.Find(new object[] { listUrl, viewId, metadataFile });
                    if (row != null)
                    {
                        SavedMetadataName = row[ExportStrings.bee()].ToString();
                        SavedOutputMode = row[ExportStrings.beg()].ToString();
                        try
                        {
                            // TryParse sets SavedRowNumber to 0 when it fails, so it is reset to
                            // 1. A DBNull value gives "" from ToString, fails to parse, and the
                            // resume starts at row 1.
                            if (!int.TryParse(row[ExportStrings.bea()].ToString(), out SavedRowNumber))
                            {
                                SavedRowNumber = 1;
                            }
                        }
                        catch (Exception ext)
                        {
                            SavedRowNumber = 1;
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bkv(), ext.Message);
                        }
                        found = true;
                    }
                    else
                    {
                        found = false;
                    }
                }
                else
                {
                    found = false;
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bkw(), exp.Message);
            }
            return found;
        }
        /// <summary>
        /// Rebuilds the column source from the metadata settings through the ref parameter, so the
        /// caller's field is disposed and replaced. It first closes any open writer, and the caller
        /// must open a new one afterwards. When a view query comes back, it also reports the list
        /// as the current progress item.
        /// </summary>
        private void LoadColumnSource(DocumentEntry list, ref ColumnSource columnSource, bool reset)
        {

            if (reset)
            {
                // Only a reset call clears the wider export state; both the writer and the old
                // source are released either way.
                ResetExportState();
            }
            if (MetadataWriter != null)
            {
                MetadataWriter.Close();
                MetadataWriter = null;
            }
            if (columnSource != null)
            {
                columnSource.Dispose();
                columnSource = null;
            }
            // The view-based flag is true for view metadata, or when physical files are exported
            // without a metadata file and a view option is chosen. For example, type not View,
            // physical files on, CreateMetadataFile off and a view type other than NoView gives
            // true.
            if (ExportSettings.Metadata.MetadataType == MetadataOptions.ExportMetadataType.View || (ExportSettings.FileOptions.ExportPhysicalFile && !ExportSettings.Metadata.CreateMetadataFile && ExportSettings.ViewOptions.ViewOptionType != ViewOptions.ViewType.NoView))
            {
                columnSource = new ColumnSource(list, ExportSettings.Metadata.MetadataColumns.AsReadOnly(), ExportSettings.Metadata.ExportMetadataColumns, true);
            }
            else
            {
                columnSource = new ColumnSource(list, ExportSettings.Metadata.MetadataColumns.AsReadOnly(), ExportSettings.Metadata.ExportMetadataColumns, false);
            }
            ViewQuery = columnSource.Query;
            // With NoColumns, ColumnTable is left as it was and the progress reporting below is
            // skipped.
            if (ExportSettings.Metadata.ExportMetadataColumns != MetadataExportOptiones.NoColumns)
            {
                if (ColumnTable != null)
                {
                    ColumnTable.Clear();
                    ColumnTable = null;
                }

                try
                {

                    ColumnTable = new System.Collections.Hashtable();
                    foreach (FieldMapping field in columnSource.Fields)
                    {
                        // First field per name wins, matching how WriteItemMetadata fills the
                        // table.
                        if (!ColumnTable.ContainsKey(field.GetName()))
                        {
                            ColumnTable.Add(field.GetName(), new ColumnEntry(field));
                        }
                    }
                }
                catch (Exception ext)
                {
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.bks(), ExportStrings.bkt(), ext.Message);
                }
                finally
                {
                    // The finally block runs even when building the table failed, so progress is
                    // still reported for any non-empty view query.
                    if (!string.IsNullOrEmpty(ViewQuery))
                    {
                        CurrentTitle = list.GetTitle();
                        CurrentLevel = 1;
                        CurrentUrl = list.GetUrl();
                        ListRootUrl = list.GetUrl();
                        CurrentItemCount = 1;
                        CurrentQuery = ViewQuery;
                        CurrentDescription = ExportStrings.bku() + list.GetUrl() + ExportStrings.ahe();
                        WriteCompletedItem();
                        // CurrentQuery is set again after WriteCompletedItem, so AddOrUpdateItem
                        // sees ViewQuery even if that call changed it. The four zero values start
                        // the list's counters at zero.
                        CurrentQuery = ViewQuery;
                        AddOrUpdateItem(ListRootUrl, CurrentStatus, 0d, 0d, 0d, 0d);
                    }
                }
            }
        }
        /// <summary>
        /// True only when usage statistics are enabled, retries are allowed and no run is in
        /// progress.
        /// </summary>
        private bool IsBufferingEnabled
        {
            get { return (UsageStatistics.IsEnabled() && RetryAllowed && !IsRunning); }
        }
        /// <summary>
        /// Zero or negative sizes give 0, and anything up to 1024 counts as 1. Larger values are
        /// divided by 1024 and rounded with Math.Round's default to-even rule: 1536 gives 1.5,
        /// which rounds to 2, and 2560 gives 2.5, which also rounds to 2.
        /// </summary>
        private double ToRoundedKilobytes(double size)
        {
            if (size > 0.0)
            {
                if (size <= 1024)
                {
                    return 1;
                }
                else
                {
                    return Math.Round((size / 1024));
                }
            }
            return 0;

        }
        /// <summary>
        /// Adds a separator token before the segment unless the path is empty or already ends with
        /// a given token. An empty path gives the segment alone, and a null path throws at the
        /// EndsWith call.
        /// </summary>
        private string AppendPathSegment(string path, string segment)
        {
            string result = path;
            if (result != string.Empty && !result.EndsWith(ExportStrings.aev()))
            {
                result += ExportStrings.bkr();
            }
            result += segment;
            return result;
        }
    }
}
