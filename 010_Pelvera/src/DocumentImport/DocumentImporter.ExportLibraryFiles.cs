/*
 * Runs the per-row import loop of the export task. For each row of the paged source listing it
 * reads the source path and destination URL, applies the row's copy options, and resolves an
 * optional "site|url" destination through a column mapper. It then filters by user selection,
 * loads or reuses the target library, and checks or creates the target folder. Last, it copies a
 * whole local folder, a single local file, or an existing remote item. Almost all state lives in
 * fields of the partial class, so each step reads what earlier steps left behind. Every row ends
 * with a summary row and a state row, and CompleteExport runs once after the loop.
 */
using d;
using Evaluation;
using Hosting;
using Logging;
using Resources;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Web;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        #region Methods

        /// <summary>
        /// Returns nothing; the outcome of each row is left in fields such as resultCode,
        /// errorOrWarning, errorOrWarningType and exportStatus. It is also written out through
        /// WriteMainLogEntry, UpsertSummaryRow and SaveStateRow, so those fields must be set before
        /// those calls.
        /// </summary>
        internal override void ExportLibraryFiles()
        {
            // URL of the library loaded last, set to the library's own root URL after a successful
            // load; while it is empty, the next row forces a fresh library load.
            string lastLibPath = string.Empty;
            // Message captured straight after LoadLibraryInfo, so that a row whose library could
            // not be loaded reports that load's error rather than a later one.
            string libraryError = string.Empty;
            string relativePath;
            // Site of the current column mapper; a row whose "site|url" destination names the same
            // site (case-insensitive) reuses the mapper instead of building a new one.
            string lastMappingSite = string.Empty;
            // Kept across rows, so when no mapper exists for a later row, the IsMappedLibrary test
            // compares against the URL mapped for an earlier row.
            string mappedLibraryUrl = string.Empty;
            BdcFields.RemoteDocument sharePointFileinformation;
            BdcFields.SharePointItem sharePointFolderInformation;
            DataRow dataRow = null;

            documentMetadataRow = -1;
            // The && short-circuits, so PrepareImport runs only when ExecuteImport returns true;
            // if either fails, no row is processed but CompleteExport below still runs.
            if (ExecuteImport() && PrepareImport())
            {
                // Two counters advance together: dataRowIndex is measured against totalDataRows,
                // while dataRowIndexDocs picks the row or page to read, so the two can drift apart
                // when a row is not counted.
                int dataRowIndex = 0;
                int dataRowIndexDocs = 0;

                for (; dataRowIndex < totalDataRows; dataRowIndex++, dataRowIndexDocs++)
                {
                    try
                    {
                        dataRow = null;
                        try
                        {
                            // In preview of an entire library, the whole table is already in
                            // memory and is indexed directly; every other case loads a one-row
                            // page at dataRowIndexDocs, so the row is always at index 0.
                            if (isPreviewMode && selectType == ResourceStrings.EntireLibraryOption())
                            {
                                dataRow = AppConfig2.LibraryQuery.dtaLibraryFiles.Rows[dataRowIndexDocs];
                            }
                            else
                            {
                                AppConfig2.LibraryQuery.LoadPage(dataRowIndexDocs, 1, false);
                                dataRow = AppConfig2.LibraryQuery.dtaLibraryFiles.Rows[0];
                            }

                            // The main list (AppConfig2) is paged in step with the library query
                            // only for location inspection backed by a batch file and for types
                            // other than entire library or location inspection; the release block
                            // near the last row mirrors these same conditions.
                            if (selectType == ResourceStrings.InspectLocationOption() && IsBatchFileCurrent)
                            {
                                AppConfig2.LoadPage(dataRowIndexDocs, 1, false);
                            }
                            else if (selectType != ResourceStrings.EntireLibraryOption() && selectType != ResourceStrings.InspectLocationOption())
                            {
                                AppConfig2.LoadPage(dataRowIndexDocs, 1, false);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failed page load is logged and leaves dataRow null, so the row is
                            // skipped below; both counters still advance through the for header.
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ex.Message);
                            dataRow = null;
                        }

                        if (dataRow == null)
                        {
                            continue;
                        }

                        // IsReady going false ends the whole loop, not just this row;
                        // CompleteExport still runs afterwards.
                        if (!IsReady)
                        {
                            break;
                        }

                        // Progress and per-row item counters start fresh for every row, so totals
                        // written for this row never include items from earlier rows.
                        TotalProgressUnits = 1d;
                        CompletedProgressUnits = 0d;
                        libraryRowCount++;
                        failedItemCount = 0;
                        skippedItemCount = 0;
                        excludedItemCount = 0;
                        currentRowIndex = dataRowIndex;

                        // A DBNull cell becomes an empty string here; an empty destination is
                        // later treated as a row to skip without counting it.
                        sourceFolderPath = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnSourcePath()]) ? "" : dataRow[ResourceStrings.ColumnSourcePath()].ToString();
                        destinationUrl = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnDestinationUrl()]) ? "" : dataRow[ResourceStrings.ColumnDestinationUrl()].ToString();
                        // Unescaping happens before the '|' check below, so an escaped separator
                        // in the cell still counts as a mapping separator.
                        destinationUrl = UnescapeValue(destinationUrl);

                        #region Read copy options

                        // Copy options and the subfolder flag are read only for entire-library and
                        // folder-list sources; for other sources the ExportFlags set by earlier
                        // rows or by setup stay in force.
                        if (AppConfig2.GetSourceType() == ResourceStrings.EntireLibraryOption() || AppConfig2.GetSourceType() == ResourceStrings.FolderListSourceType())
                        {
                            copyOption = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnCopyOption()]) ? "" : dataRow[ResourceStrings.ColumnCopyOption()].ToString();
                            // A missing value falls back to the default from ResourceStrings, and
                            // the comparison below ignores case, so any casing of the yes value
                            // turns subfolders on.
                            string subfolderOption = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnIncludeSubfolders()]) ? ResourceStrings.DefaultIncludeSubfolders() : dataRow[ResourceStrings.ColumnIncludeSubfolders()].ToString();

                            if (string.Equals(subfolderOption, ResourceStrings.YesValue(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                AppConfig2.ExportFlags.IncludeSubfolders = true;
                            }
                            else
                            {
                                AppConfig2.ExportFlags.IncludeSubfolders = false;
                            }

                            // Each known option sets all four flags, so no flag carries over from
                            // a previous row: replace sets ReplaceExisting, replace-with-versions
                            // adds KeepVersions, skip sets SkipExisting, rename sets
                            // RenameExisting, and none clears all four. An unrecognised option
                            // leaves the flags as they were.
                            if (copyOption == ResourceStrings.CopyOptionReplace())
                            {
                                AppConfig2.ExportFlags.SkipExisting = false;
                                AppConfig2.ExportFlags.ReplaceExisting = true;
                                AppConfig2.ExportFlags.KeepVersions = false;
                                AppConfig2.ExportFlags.RenameExisting = false;
                            }
                            else if (copyOption == ResourceStrings.CopyOptionNone())
                            {
                                AppConfig2.ExportFlags.SkipExisting = false;
                                AppConfig2.ExportFlags.ReplaceExisting = false;
                                AppConfig2.ExportFlags.KeepVersions = false;
                                AppConfig2.ExportFlags.RenameExisting = false;
                            }
                            else if (copyOption == ResourceStrings.CopyOptionReplaceWithVersions())
                            {
                                AppConfig2.ExportFlags.SkipExisting = false;
                                AppConfig2.ExportFlags.ReplaceExisting = true;
                                AppConfig2.ExportFlags.KeepVersions = true;
                                AppConfig2.ExportFlags.RenameExisting = false;
                            }
                            else if (copyOption == ResourceStrings.CopyOptionSkip())
                            {
                                AppConfig2.ExportFlags.SkipExisting = true;
                                AppConfig2.ExportFlags.ReplaceExisting = false;
                                AppConfig2.ExportFlags.KeepVersions = false;
                                AppConfig2.ExportFlags.RenameExisting = false;
                            }
                            else if (copyOption == ResourceStrings.CopyOptionRename())
                            {
                                AppConfig2.ExportFlags.SkipExisting = false;
                                AppConfig2.ExportFlags.ReplaceExisting = false;
                                AppConfig2.ExportFlags.KeepVersions = false;
                                AppConfig2.ExportFlags.RenameExisting = true;
                            }
                        }

                        #endregion

                        #region Get Destination folder path

                        if (AppConfig2.GetSourceType() != ResourceStrings.EntireLibraryOption() || AppConfig2.GetSourceType() != ResourceStrings.FolderListSourceType())
                        {
                            // A destination of the form "site|url" is resolved through the column
                            // mapper. Empty parts are dropped by the split, so "site|" yields one
                            // part and the destination is left unchanged.
                            if (!string.IsNullOrEmpty(destinationUrl) && destinationUrl.IndexOf('|') != -1)
                            {
                                string mapSite = string.Empty;
                                string mapUrl = string.Empty;
                                string[] folderPath = null;
                                try
                                {
                                    folderPath = destinationUrl.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
                                    if (folderPath.Length > 1)
                                    {
                                        mapSite = folderPath[0].Trim();
                                        mapUrl = folderPath[1].Trim();

                                        try
                                        {
                                            // The mapper is rebuilt only when the site changes,
                                            // and the old one is disposed first so two mappers
                                            // never stay open at once.
                                            if (lastMappingSite == string.Empty || string.Compare(lastMappingSite, mapSite, true, CultureInfo.InvariantCulture) != 0)
                                            {
                                                if (columnMapper != null)
                                                {
                                                    columnMapper.Dispose();
                                                    columnMapper = null;
                                                }
                                                columnMapper = new ColumnMapper(mapSite, webServerUrl);
                                            }

                                            if (columnMapper != null)
                                            {
                                                lastMappingSite = mapSite;
                                                // The mapped URL replaces the raw "site|url" value.
                                                // An empty result means no mapping exists, so the
                                                // row is logged as failed with result -2 and
                                                // skipped; libraryRowCount has already counted it.
                                                destinationUrl = columnMapper.MapUrl(mapSite, mapUrl);

                                                if (string.IsNullOrEmpty(destinationUrl))
                                                {
                                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogColumnMappingTitle(), ResourceStrings.MappingNotFoundLogPrefix() + mapUrl + ResourceStrings.MappingNotFoundSuffix());

                                                    resultCode = -2;
                                                    errorOrWarning = ResourceStrings.MappingNotFoundPrefix() + mapUrl + ResourceStrings.MappingNotFoundSuffix();
                                                    errorOrWarningType = ResourceStrings.StatusFailed();

                                                    WriteMainLogEntry();
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                // Without a mapper the remembered site is cleared,
                                                // so the next mapped row builds a new mapper.
                                                lastMappingSite = string.Empty;
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // On a mapping error the mapper is dropped and logged,
                                            // and destinationUrl keeps whatever value it had,
                                            // which may still be the raw "site|url" text.
                                            columnMapper = null;
                                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogColumnMappingError(), ex.Message);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ResourceStrings.DestinationParseErrorPrefix() + ex.Message);
                                }
                            }
                        }

                        #endregion

                        // The destination captured here is the one after column mapping but before
                        // folder-option suffixes are trimmed below; the URL-inspection folder
                        // branch writes this captured value to the error log.
                        logDestinationUrl = destinationUrl;
                        currentStage = 2;
                        infoDetailText = ResourceStrings.NotAvailable();
                        WriteLogEntry(sourceFolderPath, destinationUrl);

                        // With onlySelectedItems set, a row must be found in SelectionTable by its
                        // primary key and be marked selected, or it is skipped. URL sources are
                        // keyed by destination alone, other sources by source path plus
                        // destination.
                        if (onlySelectedItems)
                        {
                            DataRow selectionRow = null;
                            if (AppConfig2.GetSourceType() == ResourceStrings.InspectUrlOption() || AppConfig2.GetSourceType() == ResourceStrings.UrlListSourceType())
                            {
                                selectionRow = AppConfig2.ListContext.SelectionTable.Rows.Find(new object[] { destinationUrl });
                            }
                            else
                            {
                                selectionRow = AppConfig2.ListContext.SelectionTable.Rows.Find(new object[] { sourceFolderPath, destinationUrl });
                            }

                            if (selectionRow == null)
                            {
                                continue;
                            }

                            // The selected cell is parsed from its text, so it must hold a value
                            // bool.Parse accepts, such as "True" or "False".
                            if (!bool.Parse(selectionRow[ResourceStrings.ColumnSelected()].ToString()))
                            {
                                continue;
                            }
                        }

                        #region Using Component Values
                        try
                        {
                            // These three values are cleared for every row, so a row without the
                            // optional columns never inherits a subfolder, library name or
                            // location from an earlier row.
                            subFolderPath = "";
                            libraryColumnName = "";
                            locationValue = "";

                            if (selectType == ResourceStrings.InspectLocationOption())
                            {
                                // Each optional column is checked with IndexOf first, because
                                // reading a column a DataTable does not have throws instead of
                                // returning null.
                                if (dataRow.Table.Columns.IndexOf(ResourceStrings.ColumnSubFolder()) != -1)
                                {
                                    subFolderPath = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnSubFolder()]) ? "" : dataRow[ResourceStrings.ColumnSubFolder()].ToString();
                                }

                                if (dataRow.Table.Columns.IndexOf(ResourceStrings.ColumnLibraryName()) != -1)
                                {
                                    libraryColumnName = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnLibraryName()]) ? "" : dataRow[ResourceStrings.ColumnLibraryName()].ToString();
                                }

                                if (dataRow.Table.Columns.IndexOf(ResourceStrings.ColumnLocation()) != -1)
                                {
                                    locationValue = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnLocation()]) ? "" : dataRow[ResourceStrings.ColumnLocation()].ToString();
                                }
                            }
                            else if (selectType == ResourceStrings.InspectUrlOption())
                            {
                                if (dataRow.Table.Columns.IndexOf(ResourceStrings.ColumnLibraryName()) != -1)
                                {
                                    libraryColumnName = DBNull.Value.Equals(dataRow[ResourceStrings.ColumnLibraryName()]) ? "" : dataRow[ResourceStrings.ColumnLibraryName()].ToString();
                                }

                                try
                                {
                                    // For URL inspection, the tail of the destination picks how
                                    // far the update reaches. A tail for all files and folders is
                                    // cut off at one character before its marker, which drops the
                                    // marker and the separator in front of it. A folder tail is
                                    // cut the same way at the last counter token, and no tail
                                    // means the top folder only.
                                    if (destinationUrl.EndsWith(ResourceStrings.AllFilesAndFoldersSuffix()))
                                    {
                                        folderSelectOption = FolderOption.UpdateAllFilesAndFolders;
                                        destinationUrl = destinationUrl.Substring(0, destinationUrl.LastIndexOf(ResourceStrings.AllFilesAndFoldersMarker()) - 1);
                                    }
                                    else if (destinationUrl.EndsWith(ResourceStrings.FolderSuffix()))
                                    {
                                        folderSelectOption = FolderOption.UpdateAllFoldersOnly;
                                        destinationUrl = destinationUrl.Substring(0, destinationUrl.LastIndexOf(ResourceStrings.CounterToken()) - 1);
                                    }
                                    else
                                    {
                                        folderSelectOption = FolderOption.UpdateTopFolderOnly;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogFolderOptionTitle(), ex.Message);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // If reading these values throws, all three are cleared together, so
                            // later steps never see a mix of old and new values.
                            subFolderPath = "";
                            libraryColumnName = "";
                            locationValue = "";

                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ResourceStrings.ReadOptionsErrorPrefix(), ex.Message);
                        }
                        #endregion

                        try//load meta data file.....
                        {
                            // Metadata rows come from a lookup by source path for entire-library
                            // rows and for location rows without a batch file. With a batch file,
                            // and for URL inspection, the first metadata row is used.
                            if (selectType == ResourceStrings.EntireLibraryOption())
                            {
                                if (metadataTable != null)
                                {
                                    metadataRows = FindMetadataRows(sourceFolderPath);
                                }
                            }
                            else if (selectType == ResourceStrings.InspectLocationOption())
                            {
                                if (metadataTable != null)
                                {
                                    if (IsBatchFileCurrent)
                                    {
                                        metadataRows = new DataRow[] { metadataTable.Rows[0] };
                                    }
                                    else
                                    {
                                        metadataRows = FindMetadataRows(sourceFolderPath);
                                    }
                                }
                            }
                            else if (selectType == ResourceStrings.InspectUrlOption())
                            {
                                metadataRows = new DataRow[] { metadataTable.Rows[0] };
                            }
                        }
                        catch (Exception ex)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogMetadataTitle(), ex.Message);
                        }

                        // With NTFS mapping from the metadata file, the named column holds
                        // ";"-separated entries of "url#sub|sub". For example, "A#x|y;B#z" gives A
                        // mapped to [x, y] and B mapped to [z], with each url and sub-location
                        // list trimmed.
                        if (AppConfig2.NtfsOptions.MappingOption == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMetadataFile)
                        {
                            try
                            {
                                int ifFolderfound = -1;
                                bool isDBNull1 = false;
                                string colFolder = string.Empty;

                                string columnNa = AppConfig2.NtfsOptions.MetadataColumnName;

                                // The lists and dictionary are rebuilt for every row, so mappings
                                // from an earlier row never leak into this one.
                                locationsList = new List<string>();
                                subLocationsList = new List<string>();
                                lstMappedFolderLocationUsingCols = new Dictionary<string, List<string>>();

                                if (selectType == ResourceStrings.EntireLibraryOption() || selectType == ResourceStrings.InspectLocationOption())
                                {
                                    // Entire-library and location rows take the column from the
                                    // first matched metadata row; other source types take it from
                                    // the current data row.
                                    if (metadataRows != null && metadataTable.Rows.Count > 0)
                                    {
                                        ifFolderfound = metadataRows[0].Table.Columns.IndexOf(columnNa);
                                        isDBNull1 = DBNull.Value.Equals(metadataRows[0][columnNa]);
                                        colFolder = metadataRows[0][columnNa].ToString();
                                    }
                                }
                                else
                                {
                                    ifFolderfound = dataRow.Table.Columns.IndexOf(columnNa);
                                    isDBNull1 = DBNull.Value.Equals(dataRow[columnNa]);
                                    colFolder = dataRow[columnNa].ToString();
                                }

                                if (ifFolderfound != -1 && !isDBNull1)
                                {
                                    locationsList.AddRange(colFolder.Split(new char[] { ';' }));
                                    foreach (string location in locationsList)
                                    {
                                        string[] cols = location.Split(new char[] { '#' });
                                        string url = cols[0].Trim();
                                        string underlyingURL = cols[1].Trim();

                                        subLocationsList = new List<string>();
                                        subLocationsList.AddRange(underlyingURL.Split(new char[] { '|' }));
                                        // Dictionary.Add throws on a repeated url, and an entry
                                        // without '#' fails at cols[1]. In both cases the catch
                                        // below logs the error and keeps only the entries added
                                        // before it.
                                        lstMappedFolderLocationUsingCols.Add(url, subLocationsList);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogNtfsMappingTitle(), ex.Message);
                            }
                        }

                        #region Assign Values
                        // Status fields are reset here, after mapping and selection, so messages
                        // set by a skipped or failed earlier step do not show for this row.
                        currentSourcePath = sourceFolderPath;
                        currentPath = destinationUrl;
                        infoText = ResourceStrings.NotAvailable();
                        infoDetailText = ResourceStrings.NotAvailable();
                        errorOrWarning = "";
                        errorOrWarningType = "";
                        resultCode = 0;

                        RecordElapsedTime();
                        #endregion

                        if (DBNull.Value.Equals(destinationUrl) || destinationUrl == "")
                        {
                            // Lowering dataRowIndex cancels the increment in the for header while
                            // dataRowIndexDocs still advances. The empty row is therefore not
                            // counted against totalDataRows, and one more source row is read, with
                            // libraryRowCount restored as well.
                            dataRowIndex--;
                            libraryRowCount--;
                            continue;
                        }

                        // When this is the last counted row, the paged data is released before the
                        // row is imported; the values this row needs have already been read into
                        // fields.
                        if (dataRowIndex == totalDataRows - 1L)
                        {
                            try
                            {
                                if (!isPreviewMode)
                                {
                                    if (selectType == ResourceStrings.EntireLibraryOption() || selectType == ResourceStrings.InspectLocationOption())
                                    {
                                        AppConfig2.LibraryQuery.ReleasePages();
                                    }
                                }

                                if (selectType == ResourceStrings.InspectLocationOption() && IsBatchFileCurrent)
                                {
                                    AppConfig2.ReleasePages();
                                }

                                if (selectType != ResourceStrings.EntireLibraryOption() && selectType != ResourceStrings.InspectLocationOption())
                                {
                                    AppConfig2.ReleasePages();
                                }
                            }
                            catch (Exception ex)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ex.Message);
                                dataRow = null;
                            }
                        }

                        #region Create Or get library

                        try
                        {
                            // A new request context is built for every row and passed to
                            // MatchLibrary whenever the library has to be reloaded.
                            requestManager = new LibraryContext(webServerUrl, GetConnectionProperties(), AppConfig2.Credentials.AuthenticationType, null);
                            if (selectType != ResourceStrings.InspectUrlOption())
                            {
                                // && binds tighter than ||, so the library is reloaded when no
                                // library is loaded yet, or when the destination differs from
                                // lastLibPath (ignoring case) and does not start with lastLibPath
                                // plus the folder suffix. Rows for folders inside the current
                                // library reuse it.
                                if (lastLibPath == string.Empty || string.Compare(lastLibPath, destinationUrl, true, CultureInfo.InvariantCulture) != 0 && !ListValueSplitter.CsvFormatter.IsFirstSubstringOfSecond(destinationUrl.ToLower(), lastLibPath.ToLower() + ResourceStrings.FolderSuffix()))
                                {
                                    lastLibPath = destinationUrl;
                                    // Pending list updates are pushed before the old library
                                    // context is disposed, so they are sent before the context
                                    // switches to a new library.
                                    if (AppConfig != null)
                                    {
                                        PushListUpdates();
                                        AppConfig.Dispose();
                                        AppConfig = null;
                                    }

                                    if (ItemLocator != null)
                                    {
                                        ItemLocator.Dispose();
                                        ItemLocator = null;
                                    }

                                    TaskRunnerEventSource.InfoMessage(true);

                                    statusText = ResourceStrings.StatusReadingLibrary();
                                    statusDetailText = ResourceStrings.StatusReadingLibraryDetail();
                                    currentSourcePath = sourceFolderPath;
                                    currentPath = destinationUrl;
                                    infoText = ResourceStrings.NotAvailable();
                                    infoDetailText = ResourceStrings.NotAvailable();
                                    RecordElapsedTime();

                                    // LoadLibraryInfo reports problems through errorOrWarning,
                                    // which is why that field is copied into libraryError right
                                    // after the call; an empty value becomes the default status
                                    // text.
                                    AppConfig = LoadLibraryInfo(destinationUrl);
                                    libraryError = errorOrWarning == "" ? ResourceStrings.StatusDefault() : errorOrWarning;

                                    if (AppConfig != null)
                                    {
                                        // lastLibPath becomes the library's root URL rather than
                                        // the row's folder URL, so the prefix test above matches
                                        // every later folder inside the same library.
                                        lastLibPath = AppConfig.LibraryUrl;
                                        // The item locator is attached before LoadFileDetails,
                                        // ExportCollectedItems and BuildFieldList run, and those
                                        // three run in this order on every reload.
                                        ItemLocator = MatchLibrary(destinationUrl, requestManager);
                                        AppConfig.SetItemLocator(ItemLocator);

                                        LoadFileDetails();
                                        ExportCollectedItems();
                                        BuildFieldList();

                                        if (columnMapper != null)
                                        {
                                            // The library counts as mapped when its URL equals,
                                            // ignoring case, the URL the mapper gives for the
                                            // library's list title.
                                            mappedLibraryUrl = columnMapper.GetMappedLibraryUrl(AppConfig.UserResolver.ListTitle);
                                        }

                                        if (AppConfig.LibraryUrl.Equals(mappedLibraryUrl, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            AppConfig.IsMappedLibrary = true;
                                        }
                                        else
                                        {
                                            AppConfig.IsMappedLibrary = false;
                                        }
                                    }
                                    else
                                    {
                                        // A failed load clears lastLibPath so the next row tries
                                        // again instead of reusing a missing library.
                                        lastLibPath = string.Empty;
                                    }

                                    TaskRunnerEventSource.InfoMessage(false);
                                }
                            }
                            else
                            {
                                // For URL inspection there is no equality test: the library is
                                // reused only while the destination starts with the last library
                                // path plus the folder suffix, and every other destination reloads
                                // it.
                                if (lastLibPath == string.Empty || !ListValueSplitter.CsvFormatter.IsFirstSubstringOfSecond(destinationUrl.ToLower(), lastLibPath.ToLower() + ResourceStrings.FolderSuffix()))
                                {
                                    if (AppConfig != null)
                                    {
                                        PushListUpdates();
                                        AppConfig.Dispose();
                                        AppConfig = null;
                                    }

                                    if (ItemLocator != null)
                                    {
                                        ItemLocator.Dispose();
                                        ItemLocator = null;
                                    }

                                    TaskRunnerEventSource.InfoMessage(true);

                                    statusText = ResourceStrings.StatusReadingLibrary();
                                    statusDetailText = ResourceStrings.StatusReadingLibraryDetail();
                                    currentSourcePath = sourceFolderPath;
                                    currentPath = destinationUrl;
                                    infoText = ResourceStrings.NotAvailable();
                                    infoDetailText = ResourceStrings.NotAvailable();
                                    RecordElapsedTime();

                                    AppConfig = LoadLibraryInfo(destinationUrl);
                                    libraryError = errorOrWarning == "" ? ResourceStrings.StatusDefault() : errorOrWarning;

                                    if (AppConfig != null)
                                    {
                                        lastLibPath = AppConfig.LibraryUrl;
                                        ItemLocator = MatchLibrary(destinationUrl, requestManager);
                                        AppConfig.SetItemLocator(ItemLocator);
                                        LoadFileDetails();
                                        ExportCollectedItems();
                                        BuildFieldList();
                                    }
                                    else
                                    {
                                        lastLibPath = string.Empty;
                                    }

                                    TaskRunnerEventSource.InfoMessage(false);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ResourceStrings.LibraryAccessErrorPrefix(), ex.Message);
                        }

                        #endregion

                        // A row whose library could not be loaded is marked -700. Every library
                        // activity after accessibility is logged as not processed, and the summary
                        // and state rows are written before the loop moves on.
                        if (AppConfig == null)
                        {
                            resultCode = -700;
                            errorOrWarning = libraryError;
                            errorOrWarningType = ResourceStrings.StatusLibraryNotFound();

                            LogLibraryActivity(TaskLibraryActivityType.LibraryAccessbility, destinationUrl, errorOrWarning + ResourceStrings.LibraryAccessFailedSuffix());
                            LogLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, destinationUrl, ResourceStrings.NotProcessed());
                            LogLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, destinationUrl, ResourceStrings.NotProcessed());
                            LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, destinationUrl, ResourceStrings.NotProcessed());
                            LogLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, destinationUrl, ResourceStrings.NotProcessed());
                            LogLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, destinationUrl, ResourceStrings.NotProcessed());
                            LogLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, destinationUrl, ResourceStrings.NotProcessed());

                            WriteMainLogEntry();
                            UpsertSummaryRow();
                            // The status is reset to the default text before SaveStateRow, after
                            // UpsertSummaryRow has written the not-found status.
                            errorOrWarningType = ResourceStrings.StatusDefault();
                            SaveStateRow();
                            continue;
                        }

                        AddLibraryEntry(AppConfig);
                        SaveResultXml();

                        // Per-library counters start over only when the library URL differs from
                        // the one they were counted for, so several rows into one library add up.
                        if (countedLibraryUrl == null || countedLibraryUrl != AppConfig.LibraryUrl)
                        {
                            ResetCounters();
                        }

                        // The path inside the site is everything after the web URL and the one
                        // separator that follows it. For example, a web URL of 20 characters and a
                        // destination of 31 characters leave the last 10 characters.
                        relativePath = destinationUrl.Substring(AppConfig.UserResolver.WebUrl.Length + 1);

                        if (relativePath.EndsWith(ResourceStrings.UrlSeparator()))
                        {
                            // A trailing separator is removed by cutting at its last occurrence,
                            // so folder lookups never get a path that ends in a separator.
                            relativePath = relativePath.Substring(0, relativePath.LastIndexOf(ResourceStrings.UrlSeparator()));
                        }
                        TaskRunnerEventSource.InfoMessage(false);

                        #region Location configuration Checking...

                        // Entire-library and location rows copy from the local file system and
                        // must first have a target folder; URL-inspection rows act on items that
                        // already exist in the library.
                        if (selectType == ResourceStrings.EntireLibraryOption() || selectType == ResourceStrings.InspectLocationOption())
                        {
                            statusText = ResourceStrings.StatusCheckingFolder();
                            statusDetailText = ResourceStrings.StatusCheckingFolderDetail();
                            RecordElapsedTime();

                            sharePointFolderInformation = AppConfig.UserResolver.GetFolder(relativePath);
                            // Date format and user-id query type are copied onto every folder and
                            // file object fetched here, and the same copy is repeated for each of
                            // them below.
                            sharePointFolderInformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                            sharePointFolderInformation.UserIdQueryType = AppConfig2.DateFormats.UserIdQueryType;

                            if (!sharePointFolderInformation.Exists)
                            {
                                // With CreateMissingFolders on, a preview only logs that the
                                // folder is missing, while a real run asks ProcessPath to create
                                // it and skips the row with -2 if that fails. The second argument
                                // is true when the row has no subfolder.
                                if (AppConfig2.ExportFlags.CreateMissingFolders)
                                {
                                    if (resultCode == 0 && isPreviewMode)
                                    {
                                        currentPath = sharePointFolderInformation.DisplayUrl;
                                        errorOrWarningType = CombinePath(ResourceStrings.FolderMissingMessage(), errorOrWarningType);
                                        WriteMainLogEntry();
                                    }
                                    else if (!ProcessPath(sharePointFolderInformation, string.IsNullOrEmpty(subFolderPath), out relativePath))
                                    {
                                        resultCode = -2;
                                        errorOrWarning = ResourceStrings.FolderCreationFailed();
                                        errorOrWarningType = ResourceStrings.StatusFolderCreationFailed();
                                        WriteMainLogEntry();

                                        sharePointFolderInformation.Dispose();
                                        sharePointFolderInformation = null;
                                        continue;
                                    }
                                }
                                else
                                {
                                    // With folder creation off, a missing folder fails the row
                                    // with -2 and is also logged as a failed location for the
                                    // library.
                                    resultCode = -2;
                                    errorOrWarning = ResourceStrings.FolderNotFound();
                                    errorOrWarningType = ResourceStrings.StatusFolderNotFound();
                                    LogLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, AppConfig.LibraryUrl, relativePath);

                                    WriteMainLogEntry();

                                    sharePointFolderInformation.Dispose();
                                    sharePointFolderInformation = null;
                                    continue;
                                }
                            }

                            // The folder object is disposed here on the success path, matching the
                            // failure branches that dispose it before continuing.
                            sharePointFolderInformation.Dispose();
                            sharePointFolderInformation = null;

                            statusText = ResourceStrings.StatusCopying();
                            statusDetailText = ResourceStrings.StatusCopyingDetail();
                            RecordElapsedTime();

                            // The local source decides the mode: an existing directory is copied
                            // as a folder, an existing file on its own, and anything else fails
                            // the row with -3.
                            if (Directory.Exists(sourceFolderPath))
                            {
                                // Progress starts as the number of top-level files plus top-level
                                // subfolders of the source; deeper items are not in this total.
                                TotalProgressUnits = Directory.GetFiles(sourceFolderPath).Length + Directory.GetDirectories(sourceFolderPath).Length;
                                CompletedProgressUnits = 0d;
                                totalPushedDocs = 0;
                                IfNameExist = false;

                                if (selectType == ResourceStrings.InspectLocationOption())
                                {
                                    // Separators are stripped from the ends of the subfolder
                                    // before joining. With a one-character separator S, "SdocsS"
                                    // becomes "docs", "Sdocs" becomes "docs" and "docsS" becomes
                                    // "docs".
                                    if (subFolderPath != null && subFolderPath != "")
                                    {
                                        if (subFolderPath.StartsWith(ResourceStrings.UrlSeparator()) && subFolderPath.EndsWith(ResourceStrings.UrlSeparator()))
                                        {
                                            subFolderPath = subFolderPath.Substring(1, subFolderPath.Length - 2);
                                        }
                                        else if (subFolderPath.StartsWith(ResourceStrings.UrlSeparator()))
                                        {
                                            subFolderPath = subFolderPath.Substring(1, subFolderPath.Length - 1);
                                        }
                                        else if (subFolderPath.EndsWith(ResourceStrings.UrlSeparator()))
                                        {
                                            subFolderPath = subFolderPath.Substring(0, subFolderPath.Length - 1);
                                        }
                                        relativePath = relativePath + ResourceStrings.UrlSeparator() + subFolderPath;
                                        // HttpUtility.UrlDecode turns percent escapes back into
                                        // characters and also turns '+' into a space, so a literal
                                        // '+' in a folder name comes out as a space.
                                        relativePath = HttpUtility.UrlDecode(relativePath);
                                    }
                                    isOnlyMatchingRow = true;

                                    // The joined subfolder path is checked in its own right, and
                                    // in a real run a missing one is created with ProcessPath
                                    // before copying.
                                    sharePointFolderInformation = AppConfig.UserResolver.GetFolder(relativePath);
                                    sharePointFolderInformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                                    sharePointFolderInformation.UserIdQueryType = AppConfig2.DateFormats.UserIdQueryType;

                                    try
                                    {
                                        if (!sharePointFolderInformation.Exists)
                                        {
                                            if (resultCode == 0 && isPreviewMode)
                                            {
                                                currentPath = sharePointFolderInformation.DisplayUrl;
                                                errorOrWarningType = CombinePath(ResourceStrings.FolderMissingMessage(), errorOrWarningType);
                                                WriteMainLogEntry();
                                            }
                                            else if (!ProcessPath(sharePointFolderInformation, true, out relativePath))
                                            {
                                                resultCode = -2;
                                                errorOrWarning = ResourceStrings.FolderCreationFailed();
                                                errorOrWarningType = ResourceStrings.StatusFolderCreationFailed();
                                                WriteMainLogEntry();

                                                sharePointFolderInformation.Dispose();
                                                sharePointFolderInformation = null;
                                                continue;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ex.Message);
                                    }
                                }

                                // The file count runs on a thread-pool thread through the
                                // delegate's BeginInvoke while CopyFolder copies on this thread.
                                // EndInvoke below waits for the count to finish and rethrows any
                                // exception the count raised.
                                ExportDelegate countFiles = new ExportDelegate(CountFilesRecursively);
                                IAsyncResult countFilesResult = countFiles.BeginInvoke(sourceFolderPath, AppConfig2.ExportFlags.IncludeSubfolders, null, null);

                                // The counters are cleared again right before copying, since
                                // CopyFolder adds to these fields as it works.
                                failedItemCount = 0;
                                skippedItemCount = 0;
                                excludedItemCount = 0;

                                taskStatusTempText = relativePath;
                                copyAborted = false;

                                CopyFolder(sourceFolderPath, relativePath, AppConfig2.ExportFlags.IncludeSubfolders, 1d);

                                totalPushedDocs = countFiles.EndInvoke(countFilesResult);
                                // Excluded items are taken out of the counted total, so the error
                                // log reports only files that were meant to be pushed.
                                totalPushedDocs -= excludedItemCount;

                                WriteErrorLogEntry(sourceFolderPath, destinationUrl, totalPushedDocs, failedItemCount, skippedItemCount);

                                // Status is chosen in this order: a stop that cannot be retried,
                                // then a soft cancel, then the evaluation limit, and otherwise
                                // complete. A row that hits more than one of these gets the first.
                                if (!CanContinueRetrying)
                                {
                                    completedFilesCount = 0;
                                    failureDetail = ResourceStrings.CouldNotContinue();
                                    WriteProgressLog();

                                    exportStatus = ExportResult.CouldntContinue;
                                }
                                else if (IsTaskSoftCancelSignaled)
                                {
                                    exportStatus = ExportResult.InCompleteByCancellation;
                                }
                                else if (!EvaluationLimits.IsWithinLimits())
                                {
                                    exportStatus = ExportResult.InCompleteByEvalLimit;
                                }
                                else
                                {
                                    exportStatus = ExportResult.Complete;
                                }
                            }
                            else if (File.Exists(sourceFolderPath))
                            {
                                copyAborted = false;

                                // The local name is split at the last path separator and then at
                                // the last extension separator. For example, "report.v2.pdf" gives
                                // the name "report.v2" and the extension ".pdf".
                                string localFilename = sourceFolderPath.Substring(sourceFolderPath.LastIndexOf(ResourceStrings.PathSeparator()) + 1);
                                string localFileNameExt = localFilename.Substring(localFilename.LastIndexOf(ResourceStrings.ExtensionSeparator()));
                                localFilename = localFilename.Substring(0, localFilename.LastIndexOf(ResourceStrings.ExtensionSeparator()));

                                DataRow mdt_characterSpDr = null;
                                string checkAlreadyFileName = string.Empty;
                                string SPFileName = string.Empty;

                                // Only the first matched metadata row is used to name a single
                                // file.
                                if (metadataTable != null && metadataRows != null && metadataRows.Length > 0)
                                {
                                    mdt_characterSpDr = metadataRows[0];
                                }
                                // The naming option picks the base name: a fixed name, a value
                                // from a named metadata column, a value built by ProcessTable, or
                                // the local name. The extension of the local file is then added
                                // back.
                                if (ImportSettings != null)
                                {
                                    switch (ImportSettings.MetadataSettings.FileNameOption)
                                    {
                                        case Pelvera.DocKIT.Controls.NameOptions.UseGivenName:
                                            checkAlreadyFileName = ImportSettings.MetadataSettings.FileName;
                                            break;
                                        case Pelvera.DocKIT.Controls.NameOptions.UseNameFromMetadataTable:
                                            if (metadataRows != null && metadataRows.Length > 0)
                                            {
                                                checkAlreadyFileName = mdt_characterSpDr[ImportSettings.MetadataSettings.FileName].ToString();
                                                isFileNameMapped = true;
                                            }
                                            else
                                            {
                                                // Without metadata rows the name cannot come from
                                                // the metadata table, and both flags record that for
                                                // later steps.
                                                isFileNameMapped = false;
                                                fileNameNotMapped = true;
                                            }
                                            break;
                                        case Pelvera.DocKIT.Controls.NameOptions.UseMetadataValueAsName:
                                            checkAlreadyFileName = ProcessTable(ResourceStrings.FileNameField(), mdt_characterSpDr, sourceFolderPath, false, out SPFileName);
                                            break;
                                        case Pelvera.DocKIT.Controls.NameOptions.UseDocumentNameAsName:
                                            checkAlreadyFileName = localFilename;
                                            break;
                                    }
                                    localFilename = checkAlreadyFileName;
                                }
                                localFilename += localFileNameExt;
                                localFilename = BuildTargetName(localFilename, true);

                                if (selectType == ResourceStrings.InspectLocationOption() && subFolderPath != null && subFolderPath != "")
                                {
                                    if (subFolderPath.StartsWith(ResourceStrings.UrlSeparator()) && subFolderPath.EndsWith(ResourceStrings.UrlSeparator()))
                                    {
                                        subFolderPath = subFolderPath.Substring(1, subFolderPath.Length - 2);
                                    }
                                    else if (subFolderPath.StartsWith(ResourceStrings.UrlSeparator()))
                                    {
                                        subFolderPath = subFolderPath.Substring(1, subFolderPath.Length - 1);
                                    }
                                    else if (subFolderPath.EndsWith(ResourceStrings.UrlSeparator()))
                                    {
                                        subFolderPath = subFolderPath.Substring(0, subFolderPath.Length - 1);
                                    }
                                    relativePath = relativePath + ResourceStrings.UrlSeparator() + subFolderPath;
                                    relativePath = HttpUtility.UrlDecode(relativePath);

                                    sharePointFolderInformation = AppConfig.UserResolver.GetFolder(relativePath);
                                    sharePointFolderInformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                                    sharePointFolderInformation.UserIdQueryType = AppConfig2.DateFormats.UserIdQueryType;

                                    try
                                    {
                                        if (!sharePointFolderInformation.Exists)
                                        {
                                            if (resultCode == 0 && isPreviewMode)
                                            {
                                                currentPath = sharePointFolderInformation.DisplayUrl;
                                                errorOrWarningType = CombinePath(ResourceStrings.FolderMissingMessage(), errorOrWarningType);
                                                WriteMainLogEntry();
                                            }
                                            else if (!ProcessPath(sharePointFolderInformation, true, out relativePath))
                                            {
                                                resultCode = -2;
                                                errorOrWarning = ResourceStrings.FolderCreationFailed();
                                                errorOrWarningType = ResourceStrings.StatusFolderCreationFailed();
                                                WriteMainLogEntry();

                                                sharePointFolderInformation.Dispose();
                                                sharePointFolderInformation = null;
                                                continue;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ex.Message);
                                    }
                                }

                                // The target URL is the relative folder path, a separator and the
                                // final file name.
                                string targetFileUrl = relativePath + ResourceStrings.UrlSeparator() + localFilename;

                                TotalProgressUnits = 1d;
                                CompletedProgressUnits = 0d;
                                IfNameExist = false;

                                currentSourcePath = sourceFolderPath;
                                currentPath = targetFileUrl;
                                resultCode = 0;
                                errorOrWarning = "";
                                errorOrWarningType = "";

                                sharePointFileinformation = AppConfig.UserResolver.GetFile(targetFileUrl);

                                // When the target exists and the existing-file option asks for a
                                // new file, new names are tried until one is free.
                                if (sharePointFileinformation.Exists && AppConfig2.CheckInSettings.ExistingFileOption == ImportOptions.ExistingFileSettingsOptions.CreateNewFile)
                                {
                                    string localFileName = localFilename;

                                    if (AppConfig2.CheckInSettings.NamePrefix.Contains(ResourceStrings.CounterToken()) || AppConfig2.CheckInSettings.NameSuffix.Contains(ResourceStrings.CounterToken()))
                                    {
                                        // The loop limit starts at the row count and grows by one
                                        // on every collision, so the loop runs until a free name
                                        // is found; a row count of 0 skips it and keeps the
                                        // existing target.
                                        long noOfIterations = AppConfig2.LibraryQuery.GetRowCount();
                                        for (int i = 1; i <= noOfIterations; i++)
                                        {
                                            localFileNameExt = localFilename.Substring(localFilename.LastIndexOf('.'));
                                            // With a counter token in the prefix or suffix, each
                                            // try replaces the token with i and wraps the original
                                            // name. On a collision the name goes back to the
                                            // original, so attempt 2 is built from the same base
                                            // as attempt 1.
                                            localFilename = string.Format(ResourceStrings.NewFileNameFormat(), AppConfig2.CheckInSettings.NamePrefix.Replace(ResourceStrings.CounterToken(), i.ToString()), localFilename.Substring(0, localFilename.LastIndexOf('.')), AppConfig2.CheckInSettings.NameSuffix.Replace(ResourceStrings.CounterToken(), i.ToString()));
                                            localFilename += localFileNameExt;

                                            targetFileUrl = relativePath + ResourceStrings.UrlSeparator() + localFilename;

                                            sharePointFileinformation = AppConfig.UserResolver.GetFile(targetFileUrl);

                                            if (sharePointFileinformation.Exists)
                                            {
                                                localFilename = localFileName;
                                                noOfIterations = noOfIterations + 1;
                                            }
                                            else
                                            {
                                                break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        long noOfIterations = AppConfig2.LibraryQuery.GetRowCount();
                                        for (int i = 1; i <= noOfIterations; i++)
                                        {
                                            localFileNameExt = localFilename.Substring(localFilename.LastIndexOf('.'));
                                            // Without a counter token, the saved name is updated
                                            // after every try, so each attempt wraps the previous
                                            // one again and the fixed prefix and suffix pile up
                                            // until a free name is found.
                                            localFilename = string.Format(ResourceStrings.NewFileNameFormat(), AppConfig2.CheckInSettings.NamePrefix, localFilename.Substring(0, localFilename.LastIndexOf('.')), AppConfig2.CheckInSettings.NameSuffix);
                                            localFilename += localFileNameExt;
                                            localFileName = localFilename;

                                            targetFileUrl = relativePath + ResourceStrings.UrlSeparator() + localFilename;

                                            sharePointFileinformation = AppConfig.UserResolver.GetFile(targetFileUrl);

                                            if (sharePointFileinformation.Exists)
                                            {
                                                localFilename = localFileName;
                                                noOfIterations = noOfIterations + 1;
                                            }
                                            else
                                            {
                                                break;
                                            }
                                        }
                                    }
                                }

                                sharePointFileinformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                                sharePointFileinformation.UserIdQuery = AppConfig2.DateFormats.UserIdQueryType;

                                // The file is imported only while the task is ready, but the file
                                // object is disposed either way.
                                if (IsReady)
                                {
                                    ImportFile(sharePointFileinformation, sourceFolderPath, 1d);
                                }

                                sharePointFileinformation.Dispose();
                                sharePointFileinformation = null;

                                // The single-file path uses the same status order as the folder
                                // path, without the extra progress log for a stop that cannot be
                                // retried.
                                if (!CanContinueRetrying)
                                {
                                    exportStatus = ExportResult.CouldntContinue;
                                }
                                else if (IsTaskSoftCancelSignaled)
                                {
                                    exportStatus = ExportResult.InCompleteByCancellation;
                                }
                                else if (!EvaluationLimits.IsWithinLimits())
                                {
                                    exportStatus = ExportResult.InCompleteByEvalLimit;
                                }
                                else
                                {
                                    exportStatus = ExportResult.Complete;
                                }
                            }
                            else
                            {
                                // A source that is neither a directory nor a file fails the row
                                // with -3 and skips the summary and state rows written below.
                                resultCode = -3;
                                errorOrWarningType = ResourceStrings.SourceNotFound();
                                WriteMainLogEntry();
                                continue;
                            }
                        }
                        else if (selectType == ResourceStrings.InspectUrlOption())
                        {
                            statusText = ResourceStrings.StatusReadingItem();
                            statusDetailText = ResourceStrings.StatusReadingItemDetail();
                            RecordElapsedTime();

                            // For URL inspection, the path is first tried as a file and only then
                            // as a folder; if it is neither, the row fails with -702 and a failed
                            // location is logged.
                            sharePointFileinformation = AppConfig.UserResolver.GetFile(relativePath);
                            sharePointFileinformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                            sharePointFileinformation.UserIdQuery = AppConfig2.DateFormats.UserIdQueryType;

                            if (!sharePointFileinformation.Exists)
                            {
                                sharePointFolderInformation = AppConfig.UserResolver.GetFolder(relativePath);
                                sharePointFolderInformation.DateFormat = AppConfig2.DateFormats.DatePattern + ResourceStrings.DateTimeSeparator() + AppConfig2.DateFormats.TimePattern;
                                sharePointFolderInformation.UserIdQueryType = AppConfig2.DateFormats.UserIdQueryType;

                                if (!sharePointFolderInformation.Exists)
                                {
                                    resultCode = -702;
                                    errorOrWarning = ResourceStrings.LocationNotFound();
                                    errorOrWarningType = ResourceStrings.StatusFailed();
                                    LogLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, AppConfig.LibraryUrl, relativePath);

                                    WriteMainLogEntry();

                                    sharePointFolderInformation.Dispose();
                                    sharePointFolderInformation = null;
                                    continue;
                                }

                                // A folder hit resets the per-folder counters before ProcessFolder
                                // walks it, so the error log entry below reports this folder
                                // alone.
                                processedFolderCount++;
                                TotalProgressUnits = 1d;
                                CompletedProgressUnits = 0d;
                                totalPushedDocs = 0;
                                failedItemCount = 0;
                                skippedItemCount = 0;

                                ProcessFolder(sharePointFolderInformation, 1d);

                                // This log entry uses the destination captured before
                                // folder-option trimming, so it shows the row's destination as
                                // given after mapping.
                                WriteErrorLogEntry(sourceFolderPath, logDestinationUrl, totalPushedDocs, failedItemCount, skippedItemCount);

                                if (!CanContinueRetrying)
                                {
                                    completedFilesCount = 0;
                                    failureDetail = ResourceStrings.CouldNotContinue();
                                    WriteProgressLog();

                                    exportStatus = ExportResult.CouldntContinue;
                                }
                                else if (IsTaskSoftCancelSignaled)
                                {
                                    exportStatus = ExportResult.InCompleteByCancellation;
                                }
                                else if (!EvaluationLimits.IsWithinLimits())
                                {
                                    exportStatus = ExportResult.InCompleteByEvalLimit;
                                }
                                else
                                {
                                    exportStatus = ExportResult.Complete;
                                }
                            }
                            else
                            {
                                // An existing file is imported directly; no error log entry is
                                // written for this branch.
                                TotalProgressUnits = 1d;
                                CompletedProgressUnits = 0d;

                                if (IsReady)
                                {
                                    ImportFile(sharePointFileinformation, sourceFolderPath, 1d);
                                }

                                if (!CanContinueRetrying)
                                {
                                    exportStatus = ExportResult.CouldntContinue;
                                }
                                else if (IsTaskSoftCancelSignaled)
                                {
                                    exportStatus = ExportResult.InCompleteByCancellation;
                                }
                                else if (!EvaluationLimits.IsWithinLimits())
                                {
                                    exportStatus = ExportResult.InCompleteByEvalLimit;
                                }
                                else
                                {
                                    exportStatus = ExportResult.Complete;
                                }
                            }

                            // The file object from the lookup is disposed on both the folder and
                            // file branches.
                            sharePointFileinformation.Dispose();
                            sharePointFileinformation = null;
                        }
                        #endregion

                        // A status left at the enum default counts as complete. The completed text
                        // then depends on whether errorFileCount is above zero.
                        if (exportStatus == ExportResult.Complete || exportStatus == default(ExportResult))
                        {
                            if (errorFileCount > 0)
                            {
                                errorOrWarningType = ResourceStrings.StatusCompletedWithErrors();
                            }
                            else
                            {
                                errorOrWarningType = ResourceStrings.StatusCompleted();
                            }
                        }
                        else if (exportStatus == ExportResult.CouldntContinue)
                        {
                            errorOrWarningType = ResourceStrings.StatusCompletedWithErrors();
                        }
                        else if (exportStatus == ExportResult.InCompleteByEvalLimit)
                        {
                            errorOrWarningType = ResourceStrings.StatusEvaluationLimitReached();
                        }
                        else if (exportStatus == ExportResult.InCompleteByCancellation)
                        {
                            errorOrWarningType = ResourceStrings.StatusCancelled();
                        }

                        // The elapsed time is recorded before the summary and state rows so both
                        // carry the time for this row.
                        RecordElapsedTime();
                        UpsertSummaryRow();
                        SaveStateRow();

                        // An evaluation limit or a cancellation stops the whole loop, while a stop
                        // that cannot be retried lets the next row run.
                        if (exportStatus == ExportResult.InCompleteByEvalLimit || exportStatus == ExportResult.InCompleteByCancellation)
                        {
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception not handled earlier in the row is logged and the loop goes
                        // on to the next row; the summary and state rows for the failed row are
                        // not written.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.LogErrorTitle(), ResourceStrings.ImportRowErrorPrefix(), ex.Message);
                    }
                }
            }
            // Runs whether or not any rows were processed, including when ExecuteImport or
            // PrepareImport returned false.
            CompleteExport();
        }

        #endregion
    }
}
