/*
 * Builds destination names for imported documents, loads the metadata file and maps its columns,
 * and prepares the per-library import job before each file is uploaded. TryLoadMetadataFiles or
 * TryLoadMetadataFilesWithSize fills the shared rows table and colCollections. LoadLibraryInfo
 * then uses those, together with importSettings, to build a ColumnMapper and an ImportJob, which
 * are held in the libraryInfo and fileSetMatchHandler fields. BuildTargetName and
 * BuildAlternateName run the renaming rule rows over a file name and set
 * RuleExceptionOccuredOnFile. LoadDriveMap fills driveMappings, which ResolveMappedPath,
 * FindAlternatePaths and FindMetadataRows need, so that a file's metadata row can be found under
 * its drive-letter form or its UNC form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Web.Services.Protocols;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using BdcFields;
using Evaluation;
using Hosting;
using Logging;
using Mapping;
using Resources;
using Uploading;

namespace DocumentImport
{
    public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
    {
        #region Private Methods

        /// <summary>
        /// Checks the current folder's properties against the folder conditional rule. It loads
        /// drowFolderProperties as the only row of mdtDestLibrary and runs a DataTable.Select over
        /// it. The result is ErrorOccurred when mdtDestLibrary is null, when
        /// strFolderConditionalRule is empty, or when the select throws; in that last case
        /// errorMessage gets the resource prefix plus the exception text.
        /// </summary>
        private MetadataRuleValidationResult ValidateMetadataRule(out string errorMessage)
        {
            // The starting value stays in place for the null-table and empty-rule paths, so those
            // cases report ErrorOccurred rather than Satisfied or NotSatisfied.
            MetadataRuleValidationResult retVal = MetadataRuleValidationResult.ErrorOccurred;

            errorMessage = "";

            if (mdtDestLibrary != null)
            {
                try
                {
                    // Clearing the table first leaves at most one row, so the select below can
                    // only match zero rows or one row.
                    mdtDestLibrary.Rows.Clear();
                    if (drowFolderProperties != null)
                    {
                        mdtDestLibrary.Rows.Add(drowFolderProperties);
                        // AcceptChanges marks the added row as Unchanged, so it is not left in the
                        // Added state after the evaluation.
                        drowFolderProperties.AcceptChanges();
                    }


                    // With no rule set, no select runs and the result stays ErrorOccurred.
                    if (strFolderConditionalRule != String.Empty)
                    {
                        DataRow[] rws;
                        // When blnUseFolderSubset is set, strFolderSubsetFilter takes the place of
                        // strFolderConditionalRule as the filter expression.
                        if (blnUseFolderSubset)
                            rws = mdtDestLibrary.Select(strFolderSubsetFilter);
                        else
                            rws = mdtDestLibrary.Select(strFolderConditionalRule);
                        // With one row in the table, a match count of exactly one means the folder
                        // row meets the filter, and zero means it does not.
                        if (rws != null && rws.Length == 1)
                            retVal = MetadataRuleValidationResult.Satisfied;
                        else
                            retVal = MetadataRuleValidationResult.NotSatisfied;
                    }

                }
                catch (Exception ex)
                {
                    // A malformed filter expression makes Select throw. The error is logged
                    // together with the rule text, and callers get ErrorOccurred.
                    retVal = MetadataRuleValidationResult.ErrorOccurred;

                    errorMessage = ResourceStrings.ErrorOccurredWhileExecuteRule() + ex.Message;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ExecuteRule(), ex.Message, this.strFolderConditionalRule);
                }
            }
            return retVal;
        }

        /// <summary>
        /// Builds the upload name for a destination file. When IncludeServerKey is set and the
        /// import is transactional, a non-empty renaming filter replaces the incoming name. The
        /// extension is then split off, and every renaming rule row is applied in turn to the name
        /// so far, so the rules chain. The base is optionally truncated, and the extension is added
        /// back. The last rule error is written to the errorMessage field.
        /// </summary>
        private string BuildTargetName(string DestinationFileName, bool IncludeServerKey)
        {
            string RetVal = DestinationFileName;
            string strFileExt = "";
            string srtCases = "";
            // The flag starts true. A rule that returns ErrorOccurred sets it to false, and a
            // later Satisfied rule sets it back to true, so it reflects the last rule that either
            // matched or failed.
            this.RuleExceptionOccuredOnFile = true;

            if (IncludeServerKey)
            {
                if (IsTransactionalImporting == ResourceStrings.YES())
                {
                    // The filter is derived from strRenamingMapping only once, while it is still
                    // empty; after that the stored filter is reused on later calls.
                    if (string.IsNullOrEmpty(strRenamingFilter) && strRenamingMapping != null && strRenamingMapping != "")
                        strRenamingFilter = strRenamingMapping + ResourceStrings.ConvertStringFilter();

                    if (strRenamingFilter != null && strRenamingFilter != "")
                        RetVal = strRenamingFilter;
                }
            }

            // The extension is everything from the last occurrence of the extension marker, so a
            // name with several markers keeps all but the last suffix in the base. A name with no
            // marker gets an empty extension.
            if (RetVal.IndexOf(ResourceStrings.FileExtension()) >= 0)
            {
                strFileExt = RetVal.Substring(RetVal.LastIndexOf(ResourceStrings.FileExtension()));
                RetVal = RetVal.Substring(0, RetVal.LastIndexOf(ResourceStrings.FileExtension()));
            }

            // Each rule row gives a destination and a value column to ValidateRenamingRule,
            // together with the current name. On success, srtCases holds the renamed text, and it
            // becomes the input for the next rule.
            if (drowRenamingRules != null && drowRenamingRules.Length > 0)
            {
                RenamingRuleValidationResult rslt;
                foreach (DataRow drw in drowRenamingRules)
                {
                    // errorMessage is overwritten by each rule, so only the last rule's message
                    // remains after the loop.
                    rslt = ValidateRenamingRule(RetVal, drw[ResourceStrings.Destinations()].ToString(), drw[ResourceStrings.Values()].ToString(), out srtCases, out errorMessage);
                    if (rslt == RenamingRuleValidationResult.Satisfied)
                    {
                        RetVal = srtCases;
                        RuleExceptionOccuredOnFile = true;
                    }
                    else if (rslt == RenamingRuleValidationResult.ErrorOccurred)
                        RuleExceptionOccuredOnFile = false;
                }
            }

            // The limit is reduced by the extension length so the finished name fits
            // intCharLength. For example, with intCharLength 50 and a 4-character extension the
            // base is cut to 46 characters. If the difference is zero or negative, TruncateTo
            // returns the base unchanged.
            if (blnRemoveChars)
                RetVal = TruncateTo(RetVal, intCharLength - strFileExt.Length);

            // The base is trimmed before the extension is added back, so trailing spaces left by a
            // rule or by truncation do not end up before the extension.
            return (RetVal.Trim() + strFileExt).Trim();
        }

        /// <summary>
        /// Builds the alternate name with the alternate rule set. It differs from BuildTargetName
        /// in four ways: it never derives the renaming filter from strRenamingMapping, it does not
        /// split off an extension, it truncates the whole name to intCharsLength, and it writes
        /// rule errors to alternateErrorMessage.
        /// </summary>
        private string BuildAlternateName(string DestinationFileName, bool IncludeServerKey)
        {
            string RetVal = DestinationFileName;
            string srtCases = "";
            RuleExceptionOccuredOnFile = true;

            // This uses strRenamingFilter only if it is already set, for example by an earlier
            // BuildTargetName call; otherwise the incoming name is used.
            if (IncludeServerKey)
            {
                if (IsTransactionalImporting == ResourceStrings.YES())
                {

                    if (strRenamingFilter != null && strRenamingFilter != "")
                        RetVal = strRenamingFilter;
                }
            }

            // The rules chain the same way as in BuildTargetName: each satisfied rule's output
            // becomes the next rule's input, and RuleExceptionOccuredOnFile follows the last rule
            // that either matched or failed.
            if (drowAlternateRenamingRules != null && drowAlternateRenamingRules.Length > 0)
            {
                RenamingRuleValidationResult rslt;
                foreach (DataRow drw in drowAlternateRenamingRules)
                {
                    rslt = ValidateRenamingRule(RetVal, drw[ResourceStrings.Destinations()].ToString(), drw[ResourceStrings.Values()].ToString(), out srtCases, out alternateErrorMessage);
                    if (rslt == RenamingRuleValidationResult.Satisfied)
                    {
                        RetVal = srtCases;
                        RuleExceptionOccuredOnFile = true;
                    }
                    else if (rslt == RenamingRuleValidationResult.ErrorOccurred)
                    {
                        RuleExceptionOccuredOnFile = false;
                    }
                }
            }

            // Truncation here counts the whole name, extension included, because no extension was
            // split off.
            if (blnRemoveAlternateChars)
            {
                RetVal = TruncateTo(RetVal, intCharsLength);
            }

            // Only outer whitespace is trimmed. Inner spaces produced by the rules are kept.
            return RetVal.Trim();
        }

        /// <summary>
        /// Returns the first Length characters of the name. A name that already fits, or a Length
        /// of zero or below, comes back unchanged. For example, "Report2020" with Length 6 gives
        /// "Report", and with Length 0 it stays "Report2020".
        /// </summary>
        private string TruncateTo(string DestinationFileName, int Length)
        {
            if (DestinationFileName.Length <= Length || Length <= 0)
                return DestinationFileName;
            else
                return DestinationFileName.Substring(0, Length);
        }

        /// <summary>
        /// Loads the metadata file into rows and builds colCollections, the list of columns the
        /// import job will map. For transactional imports it also checks the batch (error) file.
        /// The two checks run in separate try blocks, so a failure in one does not skip the other.
        /// Each failure adds to intErrorCount and records an activity status. Transactional runs
        /// succeed only if both parts succeed; other runs depend only on the metadata part.
        /// </summary>
        private bool TryLoadMetadataFiles()
        {
            bool ret = false;
            bool retForBatch = false;

            try
            {
                // The metadata file is opened with impersonation turned off, while the batch file
                // below is opened with it turned on.
                AppConfig2.ImpersonationEnabled = false;
                // ret is set to true after this block whenever no exception is thrown, including
                // when AccessMetadataFile returns false and rows is not loaded.
                if (AppConfig2.AccessMetadataFile(AppConfig2.DateFormats.MetadataFilePath, AppConfig2.DateFormats.MetadataFileName))
                {
                    this.strActivityStatus = ResourceStrings.DoesMetaDataFileExists();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ResourceStrings.DoesMetaDataFileExists());
                    // rows is the table that FindMetadataRows later searches for each file's
                    // metadata row.
                    this.rows = AppConfig2.GetMetadataFileContent();
                    colCollections = new List<DataColumn>();

                    #region  Multi-value Sub value columns.


                    // Every column of the metadata file is used as-is when a mapping file is used,
                    // or when the choice-column mapping template is combined with ImportAll. Every
                    // other combination goes through the mapping-column switch below.
                    if (AppConfig2.DateFormats.ColumnMapping == ColumnMappingOptions.UseMappingFile ||
                        (AppConfig2.DateFormats.ColumnMapping == ColumnMappingOptions.UseMappingTemplate && AppConfig2.DateFormats.ColumnMappingTemplateName == ResourceStrings.ChoiceColumnFormatMappingTemplate() && AppConfig2.DateFormats.MetadataOptions == MetadataOptions.ImportAll))
                    {
                        foreach (DataColumn dtCol in this.rows.Columns)
                        {
                            this.colCollections.Add(dtCol);
                        }
                    }
                    else
                    {
                        // lstMultiSubFieldColumn collects every mapped destination name, and
                        // lstMultiColumn collects the source names of choice-type mappings. Both
                        // are used to keep those names out of the file's own columns.
                        List<string> lstMultiColumn = new List<string>();
                        List<string> lstMultiSubFieldColumn = new List<string>();
                        switch (AppConfig2.DateFormats.MetadataOptions)
                        {
                            // ImportAll example: mappings A->X (choice) and B->Y (text) with file
                            // columns A, B, Y, Z. A new column X is added. Then A is dropped as a
                            // choice source, Y is dropped as a mapped destination, and B and Z are
                            // kept, giving X, B, Z.
                            case MetadataOptions.ImportAll:

                                foreach (MappingColumns mapCol in importSettings.ColumnMapping.Columns)
                                {
                                    lstMultiSubFieldColumn.Add(mapCol.Destination);
                                    if (String.Equals(mapCol.type, ResourceStrings.TaskFieldType_Choice(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        colCollections.Add(new DataColumn(mapCol.Destination));
                                        lstMultiColumn.Add(mapCol.Source);
                                    }
                                }
                                // These are the actual DataColumn objects of rows, added after the
                                // new choice columns, so choice columns come first in
                                // colCollections.
                                foreach (DataColumn dtCol in this.rows.Columns)
                                {
                                    if (!lstMultiSubFieldColumn.Contains(dtCol.ColumnName) && !lstMultiColumn.Contains(dtCol.ColumnName))
                                        colCollections.Add(dtCol);
                                }
                                break;
                            // ImportSelected keeps only new columns named after choice-type
                            // destinations. No file columns are added. An options value that
                            // matches neither case leaves colCollections empty.
                            case MetadataOptions.ImportSelected:

                                foreach (MappingColumns mapCol in importSettings.ColumnMapping.Columns)
                                {
                                    if (String.Equals(mapCol.type, ResourceStrings.TaskFieldType_Choice(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        colCollections.Add(new DataColumn(mapCol.Destination));
                                    }
                                }
                                break;
                        }
                    }
                    #endregion Multi-value Sub value columns.
                }
                // The metadata part counts as successful here even when the file was not accessed.
                ret = true;
            }
            catch (Exception ex)
            {
                // The log records the exception. The activity status then says whether the
                // metadata path was missing or shows the exception text.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DoesFileExistError(), ex.Message);

                this.intErrorCount += 1;
                // File.Exists is given the metadata folder path rather than a full file name, so
                // this branch distinguishes a missing path from other errors.
                if (!File.Exists(AppConfig2.DateFormats.MetadataFilePath))
                {
                    this.strActivityStatus = ResourceStrings.FileNotExist();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ResourceStrings.FileNotExist());
                }
                else
                {
                    this.strActivityStatus = ex.Message.Trim();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ex.Message.Trim());
                }

                ret = false;
            }

            // The batch-file check runs even when the metadata part failed, so both statuses are
            // reported in one pass.
            try
            {
                // For non-transactional imports this block does nothing and retForBatch becomes
                // true.
                if (IsTransactionalImporting == ResourceStrings.YES())
                {
                    // Impersonation is enabled for the batch file and stays enabled after this
                    // method returns.
                    AppConfig2.ImpersonationEnabled = true;
                    if (AppConfig2.AccessMetadataFile(AppConfig2.ErrorFile.FolderPath, AppConfig2.ErrorFile.FileName))
                    {
                        this.strBatchActivityStatus = ResourceStrings.DoesMetaDataFileExists();
                        LogActivity(TaskActivityType.DoesBatchFileExist, ResourceStrings.DoesMetaDataFileExists());
                    }
                }

                retForBatch = true;
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DoesFileExistError(), ex.Message);

                this.intErrorCount += 1;
                if (!File.Exists(AppConfig2.ErrorFile.FolderPath))
                {
                    this.strBatchActivityStatus = ResourceStrings.FileNotExist();
                    LogActivity(TaskActivityType.DoesBatchFileExist, ResourceStrings.FileNotExist());
                }
                else
                {
                    this.strBatchActivityStatus = ex.Message.Trim();
                    LogActivity(TaskActivityType.DoesBatchFileExist, ex.Message.Trim());
                }
                retForBatch = false;
            }

            // For transactional imports both parts must succeed. For example, if the metadata part
            // succeeds but the batch check throws, the result is false.
            if (IsTransactionalImporting == ResourceStrings.YES())
            {
                if (retForBatch)
                {
                    if (ret)
                        return true;
                }
                return false;
            }

            return ret;
        }

        /// <summary>
        /// Does the same metadata load as TryLoadMetadataFiles, but also reports the file's row
        /// count through TotalRows and never checks the batch file. The whole-file column list is
        /// used only when the mapping-file option is set; the choice-template case goes through the
        /// switch.
        /// </summary>
        private bool TryLoadMetadataFilesWithSize(out long TotalRows)
        {
            TotalRows = 0;
            // This sets UseImpersonation, not ImpersonationEnabled, before opening the metadata
            // file.
            AppConfig2.UseImpersonation = true;
            try
            {
                // TotalRows starts at 0 and is filled by the AccessMetadataFile overload. When the
                // call returns false, the method falls through to return false without logging.
                if (AppConfig2.AccessMetadataFile(AppConfig2.DateFormats.MetadataFilePath, AppConfig2.DateFormats.MetadataFileName, out TotalRows))
                {
                    this.strActivityStatus = ResourceStrings.DoesMetaDataFileExists();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ResourceStrings.DoesMetaDataFileExists());
                    this.rows = AppConfig2.GetMetadataFileContent();
                    colCollections = new List<DataColumn>();
                    // Column selection follows the same rules and order as the ImportAll and
                    // ImportSelected cases in TryLoadMetadataFiles.
                    if (AppConfig2.DateFormats.ColumnMapping == ColumnMappingOptions.UseMappingFile)
                    {
                        foreach (DataColumn dtCol in this.rows.Columns)
                        {
                            this.colCollections.Add(dtCol);
                        }
                    }
                    else
                    {
                        List<string> lstMultiColumn = new List<string>();
                        List<string> lstMultiSubFieldColumn = new List<string>();

                        switch (AppConfig2.DateFormats.MetadataOptions)
                        {
                            case MetadataOptions.ImportAll:

                                foreach (MappingColumns mapCol in importSettings.ColumnMapping.Columns)
                                {
                                    lstMultiSubFieldColumn.Add(mapCol.Destination);
                                    if (String.Equals(mapCol.type, ResourceStrings.TaskFieldType_Choice(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        colCollections.Add(new DataColumn(mapCol.Destination));
                                        lstMultiColumn.Add(mapCol.Source);
                                    }
                                }

                                foreach (DataColumn dtCol in this.rows.Columns)
                                {
                                    if (!lstMultiSubFieldColumn.Contains(dtCol.ColumnName) && !lstMultiColumn.Contains(dtCol.ColumnName))
                                        colCollections.Add(dtCol);
                                }
                                break;
                            case MetadataOptions.ImportSelected:
                                foreach (MappingColumns mapCol in importSettings.ColumnMapping.Columns)
                                {
                                    if (String.Equals(mapCol.type, ResourceStrings.TaskFieldType_Choice(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        colCollections.Add(new DataColumn(mapCol.Destination));
                                    }
                                }

                                break;
                        }
                    }
                    // Success is reported only when the file was accessed and its content loaded.
                    // Both failure paths reach the final return false.
                    return true;
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DoesFileExistWithSizeError(), ex.Message);

                this.intErrorCount += 1;
                if (!File.Exists(AppConfig2.DateFormats.MetadataFilePath))
                {
                    this.strActivityStatus = ResourceStrings.FileNotExist();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ResourceStrings.FileNotExist());
                }
                else
                {
                    this.strActivityStatus = ex.Message.Trim();
                    LogActivity(TaskActivityType.DoesMetadataFileExist, ex.Message.Trim());
                }

            }
            // This return covers both an inaccessible file and a caught exception; only the
            // exception path adds to intErrorCount.
            return false;
        }

        /// <summary>
        /// Uploads one file to its document library. The library context chooses a FileImport for
        /// the path, and ImportFileToSpLibrary performs the upload. Entry and exit are logged
        /// around it. Any exception is logged and turned into a null result, so callers must treat
        /// null as a failed upload.
        /// </summary>
        private FileUploadResult MatchLibrary(string DestinationFilePath, LibraryContext libraryContext)
        {
            FileUploadResult retUploadResult = null;
            FileImport fileImport = null;
            string strErrorMessage = "";
            try
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LibraryModuleName(), ResourceStrings.ImportFileToSpLibrary(), DestinationFilePath, ResourceStrings.LogEntry());
                // strErrorMessage is filled by reference but not returned. If GetFileImporter
                // returns null, the next call throws and is caught below.
                fileImport = libraryContext.GetFileImporter(DestinationFilePath, ref strErrorMessage);
                retUploadResult = fileImport.ImportFileToSpLibrary(DestinationFilePath);

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LibraryModuleName(), ResourceStrings.ImportFileToSpLibrary(), DestinationFilePath, ResourceStrings.LogExit());
            }
            catch (Exception ex)
            {
                // On failure the exception text takes the place of the exit marker in the log
                // entry.
                retUploadResult = null;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LibraryModuleName(), ResourceStrings.ImportFileToSpLibrary()
                    , DestinationFilePath, ex.Message);
            }
            return retUploadResult;

        }


        /// <summary>
        /// Resolves the destination library for a file and prepares everything needed to import
        /// into it. It reads conversion status, replaces the ColumnMapper held in libraryInfo,
        /// chooses how system dates and users are kept, sorts mapping columns by field type, and
        /// builds a new ImportJob in fileSetMatchHandler. It returns null when the destination is
        /// not found or when any step throws; in that case every library activity row is logged.
        /// </summary>
        private LibraryInfo LoadLibraryInfo(string DestinationFile)
        {
            LibraryLocator fp = null;
            LibraryInfo ret = null;
            string strFileImportDateOption = "";
            string strFileImportUserOption = "";
            try
            {
                // LibraryLocator resolves the file's web and library through the SharePoint client
                // proxies; fp supplies currentWeb and the initialise calls below.
                fp = LibraryLocator.GetFileProperty(DestinationFile, SPClientProxies);
                ret = fp.GetDestinationFileProperty(DestinationFile);
                // Only a FileExists value of exactly 1 continues. Any other value, or a null
                // result, returns null without logging library activity.
                if (ret != null && ret.FileExists == 1)
                {
                    // The configured append method is cast straight into the LibraryInfo enum, so
                    // the two enums must keep matching numeric values.
                    ret.FillInFieldAppendStatus = (LibraryInfo.FillInFieldAppendType)AppConfig2.DateFormats.FillInFieldDataAppendMethod;
                    try
                    {
                        // If the conversion status cannot be read, the file is treated as fully
                        // converted (100 percent and processed), so the import goes ahead.
                        FileInspector contentTypeImporter = new FileInspector();
                        ret.ConversionPercentage = contentTypeImporter.GetStartPercentage();
                        ret.ConversionState.Processed = contentTypeImporter.IsConversionProcessed();
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.NoAccessVerfiyError(), ResourceStrings.UnableToCheckConversionStatus(), ex.Message);
                        ret.ConversionPercentage = 100;
                        ret.ConversionState.Processed = true;
                    }

                    LogLibraryActivity(TaskLibraryActivityType.LibraryAccessbility, ret.DestinationFilePath, ResourceStrings.PermissionsToUpload_Yes());
                    LogLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, ret.DestinationFilePath, ResourceStrings.PermissionsToUpload_Yes());

                    // The previous ColumnMapper is disposed before it is replaced, so only one is
                    // held across calls. If the constructor throws, libraryInfo stays null.
                    try
                    {
                        if (libraryInfo != null)
                        {
                            libraryInfo.Dispose();
                            libraryInfo = null;
                        }
                        libraryInfo = new ColumnMapper(fp.currentWeb, SPClientProxies);
                    }
                    catch (Exception ex)
                    {
                        libraryInfo = null;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.UnableToReadLibraryDetails(), ex.Message);
                    }
                    finally
                    {
                        // The finally block gives fp and ret the same libraryInfo, which may be
                        // null, and initialises content types even when building the mapper
                        // failed.
                        fp.librInfo = libraryInfo;
                        fp.InitializeContentTypeInfo();
                        ret.librInfo = libraryInfo;
                    }

                    // These run after InitializeContentTypeInfo, which the finally block above
                    // always calls first.
                    fp.InitializeDocumentSetInfo();
                    fp.IntializeFieldColumnInformation();


                    // Without importSettings, both date and user options stay empty strings and
                    // are passed to ImportJob that way.
                    if (importSettings != null)
                    {
                        // Any of the four date flags turns date importing on. Versioned libraries
                        // get VERSIONRETAINDATETIME, and non-versioned libraries or a missing
                        // mapper get VERSIONRETAINDATE.
                        if (importSettings.MetadataSettings.ImportFileCreatedDate || importSettings.MetadataSettings.ImportFileModifiedDate || importSettings.MetadataSettings.ImportFolderCreatedDate || importSettings.MetadataSettings.ImportFolderModifiedDate)
                        {

                            if (libraryInfo != null && libraryInfo.supportVersions)
                            {
                                strFileImportDateOption = ResourceStrings.VERSIONRETAINDATETIME();
                                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, ret.DestinationFilePath, ResourceStrings.VERSIONRETAINDATETIME());
                            }
                            else
                            {
                                strFileImportDateOption = ResourceStrings.VERSIONRETAINDATE();
                                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, ret.DestinationFilePath, ResourceStrings.VERSIONRETAINDATE());
                            }
                        }
                        else
                        {
                            strFileImportDateOption = ResourceStrings.NoImporting();
                            LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, ret.DestinationFilePath, ResourceStrings.NoImporting());
                        }

                        // User importing uses the same two option strings as dates, chosen by the
                        // same version check.
                        if (importSettings.MetadataSettings.ImportFileCreatedBy || importSettings.MetadataSettings.ImportFileModifiedBy || importSettings.MetadataSettings.ImportFolderCreatedBy || importSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            if (libraryInfo != null && libraryInfo.supportVersions)
                            {
                                strFileImportUserOption = ResourceStrings.VERSIONRETAINDATETIME();
                                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemUser, ret.DestinationFilePath, ResourceStrings.VERSIONRETAINDATETIME());
                            }
                            else
                            {
                                strFileImportUserOption = ResourceStrings.VERSIONRETAINDATE();
                                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemUser, ret.DestinationFilePath, ResourceStrings.VERSIONRETAINDATE());
                            }
                        }
                        else
                        {
                            strFileImportUserOption = ResourceStrings.NoImporting();
                            LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemUser, ret.DestinationFilePath, ResourceStrings.NoImporting());
                        }
                    }

                    // The previous import job is disposed before a new one is created, so a
                    // failure further down leaves fileSetMatchHandler null.
                    if (fileSetMatchHandler != null)
                    {
                        fileSetMatchHandler.Dispose();
                        fileSetMatchHandler = null;
                    }

                    bool blnCheckOut = false;
                    // dSubFieldsColumns is rebuilt on each call, while the choice, lookup, user
                    // and large-string column lists are added to as they stand.
                    dSubFieldsColumns = new List<String>();

                    #region Getting SubField Filed Names
                    // Mapping columns are sorted by field type. Multi-line strings go to
                    // dSubFieldsColumns, and choice, lookup, user and large-string columns each go
                    // to their own list. Mappings with no type, and destinations ending in the
                    // sub-field suffix, are skipped.
                    if (importSettings != null)
                    {
                        foreach (MappingColumns mapCol in importSettings.ColumnMapping.Columns)
                        {
                            string fieldType = mapCol.type;
                            if (fieldType == null)
                                continue;

                            // A MultiString destination is added by name after trimming, with no
                            // duplicate check, unlike the other types.
                            if (fieldType == ResourceStrings.FieldType_MultiString())
                            {
                                string strMFieldName = mapCol.Destination;
                                if (strMFieldName.Trim().EndsWith(ResourceStrings.MultiLineSubFieldSuffix()))
                                {
                                    continue;
                                }

                                dSubFieldsColumns.Add(strMFieldName.Trim());
                            }
                            else if (fieldType == ResourceStrings.FieldType_Choice())
                            {
                                string strChoiceFieldName = mapCol.Destination;
                                if (strChoiceFieldName.Trim().EndsWith(ResourceStrings.MultiLineSubFieldSuffix()))
                                {
                                    continue;
                                }

                                // A new DataColumn is built from the trimmed destination name
                                // before the Contains check is made against the existing list.
                                DataColumn tempDtColumn = new DataColumn(strChoiceFieldName.Trim());
                                if (tempDtColumns.Contains(tempDtColumn))
                                    continue;
                                else
                                    tempDtColumns.Add(tempDtColumn);
                            }
                            else if (fieldType == ResourceStrings.FieldType_Lookup())
                            {
                                string strLookupFieldName = mapCol.Destination;
                                if (strLookupFieldName.Trim().EndsWith(ResourceStrings.MultiLineSubFieldSuffix()))
                                {
                                    continue;
                                }

                                DataColumn tempDtColumn1 = new DataColumn(strLookupFieldName.Trim());
                                if (tempLookupColumns.Contains(tempDtColumn1))
                                    continue;
                                else
                                    tempLookupColumns.Add(tempDtColumn1);
                            }
                            else if (fieldType == ResourceStrings.FieldType_User())
                            {
                                string strUserFieldName = mapCol.Destination;
                                if (strUserFieldName.Trim().EndsWith(ResourceStrings.MultiLineSubFieldSuffix()))
                                {
                                    continue;
                                }

                                DataColumn tempDtColumn2 = new DataColumn(strUserFieldName.Trim());
                                if (tempUserColumns.Contains(tempDtColumn2))
                                    continue;
                                else
                                    tempUserColumns.Add(tempDtColumn2);
                            }
                            else if (fieldType == ResourceStrings.FieldType_LargeString())
                            {
                                string strLargeStrFieldName = mapCol.Destination;
                                if (strLargeStrFieldName.Trim().EndsWith(ResourceStrings.MultiLineSubFieldSuffix()))
                                {
                                    continue;
                                }

                                DataColumn tempDtColumn3 = new DataColumn(strLargeStrFieldName.Trim());
                                if (tempLargeStrColumns.Contains(tempDtColumn3))
                                    continue;
                                else
                                    tempLargeStrColumns.Add(tempDtColumn3);
                            }
                        }

                    }

                    #endregion
                    // Check-out is off once the import status is Completed. Otherwise it is on
                    // when there is at least one multi-line column or when FillDate is set.
                    if (IsTransactionalImporting != ResourceStrings.UpdateProcessStatus_Completed())
                        blnCheckOut = (dSubFieldsColumns.Count > 0 || AppConfig2.DateFormats.FillDate);

                    // The job receives the library info, the column lists built here and by the
                    // metadata loaders, the check-out flag, and the date and user options. The
                    // metadata loaders must run first so colCollections is set.
                    fileSetMatchHandler = new ImportJob(ret, colCollections, tempDtColumns, tempLookupColumns, tempUserColumns, tempLargeStrColumns, dSubFieldsColumns, null, false, blnCheckOut, strFileImportDateOption, strFileImportUserOption, AppConfig2.DateFormats);

                    // UpdateContentTypeFlag runs after the new job exists, because it reads rows
                    // and HasMatchingFile.
                    UpdateContentTypeFlag();
                }
                else
                {
                    // This is the non-existing-destination path. Unlike the catch blocks below, no
                    // library activity is logged.
                    return null;
                }
            }
            catch (SoapException sopExeption)
            {
                // A SOAP fault's Detail text is preferred over the exception message when it
                // exists.
                strErrorMessage = sopExeption.Detail != null ? sopExeption.Detail.InnerText : sopExeption.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LibraryModuleName(), ResourceStrings.NoAccessVerfiyError(), DestinationFile, strErrorMessage, sopExeption.Message);

                // Accessibility gets the error text plus the client message, and every later
                // library activity gets a hyphen, so each status row has an entry even though its
                // step never ran.
                LogLibraryActivity(TaskLibraryActivityType.LibraryAccessbility, DestinationFile, strErrorMessage + ResourceStrings.ClientMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, DestinationFile, ResourceStrings.HyphenMessage());

                LogLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, DestinationFile, ResourceStrings.HyphenMessage());
                return null;
            }
            catch (Exception ex)
            {
                // Non-SOAP errors log the same set of activities as the SOAP path, using the plain
                // exception message.
                strErrorMessage = ex.Message;

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LibraryModuleName()
                    , ResourceStrings.NoAccessVerfiyError()
                    , DestinationFile, ex.Message);

                LogLibraryActivity(TaskLibraryActivityType.LibraryAccessbility, DestinationFile, strErrorMessage + ResourceStrings.ClientMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, DestinationFile, ResourceStrings.HyphenMessage());
                LogLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, DestinationFile, ResourceStrings.HyphenMessage());

                return null;
            }
            return ret;
        }

        /// <summary>
        /// True only when EvaluationLimits reports a cancel request, CanContinueRetrying is true,
        /// no soft cancel is signaled, and CanRetry allows another attempt; every other combination
        /// gives false.
        /// </summary>
        private bool IsReady
        {
            get
            {
                // All four conditions must hold. For example, with BatchFlag true and minRecords
                // 0, CanRetry is false and so is this property.
                if (EvaluationLimits.IsCancelRequested() == true && CanContinueRetrying && !IsTaskSoftCancelSignaled && CanRetry)
                    return true;
                return false;
            }
        }

        /// <summary>
        /// Outside batch mode this is always true. In batch mode it is true only while minRecords
        /// is not zero.
        /// </summary>
        private bool CanRetry
        {
            get
            {
                // minRecords acts as a remaining-retry counter that DecrementRetries lowers. For
                // example, starting from 2 in batch mode, two decrements reach 0 and retries stop.
                return (BatchFlag == false || minRecords != 0);
            }
        }

        /// <summary>
        /// True when the batch (error) file has the same folder and file name as the metadata file,
        /// using exact, case-sensitive string comparison.
        /// </summary>
        private bool IsBatchFileCurrent
        {

            get
            {
                bool returnValue = false;
                try
                {
                    // Both the folder and the name must match; a different folder with the same
                    // name gives false.
                    returnValue = AppConfig2.ErrorFile.FolderPath == AppConfig2.DateFormats.MetadataFilePath && AppConfig2.ErrorFile.FileName == AppConfig2.DateFormats.MetadataFileName ? true : false;

                    return returnValue;
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.IsBatchFileChangeCheckError(), ex.Message);
                    return false;
                }
            }

        }

        /// <summary>
        /// Lowers minRecords only in batch mode and never below zero, so repeated calls at zero
        /// leave it at zero.
        /// </summary>
        private void DecrementRetries()
        {
            if (BatchFlag == true)
            {
                if (minRecords > 0)
                    minRecords--;
            }
        }

        /// <summary>
        /// Converts a byte count to whole kilobytes. Zero or negative input gives 0, anything from
        /// 1 to 1024 bytes gives 1, and larger values use integer division. For example, 1500 gives
        /// 1 and 2048 gives 2.
        /// </summary>
        private double ToKilobytes(long Bytes)
        {
            if (Bytes > 0)
            {

                // Values from 1 to 1024 are rounded up to 1 so that a non-empty file never shows
                // as 0 KB.
                if (Bytes <= 1024)
                    return 1;
                else
                    return Bytes / 1024;

            }
            else
            {
                return 0;
            }

        }

        /// <summary>
        /// Sets manageFolders, which is false when the import status is Completed and is otherwise
        /// recalculated from the two expressions below.
        /// </summary>
        private void UpdateContentTypeFlag()
        {
            manageFolders = false;

            if (IsTransactionalImporting != ResourceStrings.UpdateProcessStatus_Completed())
            {
                int r = 1;
                // With r fixed at 1, the first condition holds, so on this branch manageFolders
                // becomes true.
                manageFolders = r > 0 || AppConfig2.DateFormats.FillDate || importSettings.MetadataSettings.FileContentTypeOption != ContentTypeOptions.None ? true : manageFolders;
                // This line keeps manageFolders true once it is set, and sets it when rows is
                // loaded or HasMatchingFile returns true.
                manageFolders = manageFolders || rows != null || HasMatchingFile() ? true : manageFolders;
            }

        }

        private bool IsFinished
        {
            get
            {
                return blnFinished;
            }
        }

        /// <summary>
        /// Joins a folder and a name. A separator is added only when the folder is non-empty and
        /// does not already end with one. For example, an empty folder returns just the name, and a
        /// folder that already ends with the separator gets no second one.
        /// </summary>
        private string CombinePath(string FolderPath, string Name)
        {
            string retValue = FolderPath;
            // The check tests PathSeparator while the appended text is PathSeparatorText; both
            // come from resource strings.
            if (retValue != String.Empty && !retValue.EndsWith(ResourceStrings.PathSeparator()))
                retValue += ResourceStrings.PathSeparatorText();
            retValue += Name;
            return retValue;
        }

        /// <summary>
        /// Reports whether a file has the System attribute. Null or blank paths give false. A path
        /// whose attributes cannot be read counts as a system file, so it is skipped, and every
        /// true result is logged.
        /// </summary>
        private bool IsSystemFile(string FilePath)
        {
            bool isSystem = false;
            // Blank input skips the attribute check and the log entry, and returns false.
            if (FilePath != null && FilePath.Trim() != String.Empty)
            {
                FileInfo fileInfo = null;
                try
                {
                    fileInfo = new FileInfo(FilePath);
                    isSystem = (fileInfo.Attributes & FileAttributes.System) == FileAttributes.System;
                }
                catch (Exception)
                {
                    // Errors such as access denied or a malformed path make the file count as a
                    // system file, so the caller skips it instead of failing.
                    isSystem = true;
                }
                finally
                {
                    fileInfo = null;
                }
            }
            if (isSystem)
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SystemFileSkipped(), FilePath);
            return isSystem;
        }

        /// <summary>
        /// Applies the same rules as IsSystemFile to a folder: blank input is not treated as a
        /// system folder, unreadable attributes count as system, and each true result is logged.
        /// </summary>
        private bool IsSystemDirectory(string FolderPath)
        {
            bool isSystem = false;
            if (FolderPath != null && FolderPath.Trim() != String.Empty)
            {
                DirectoryInfo directoryInfo = null;
                try
                {
                    directoryInfo = new DirectoryInfo(FolderPath);
                    isSystem = (directoryInfo.Attributes & FileAttributes.System) == FileAttributes.System;
                }
                catch (Exception)
                {
                    // A folder whose attributes cannot be read counts as a system folder and is
                    // skipped.
                    isSystem = true;
                }
                finally
                {
                    directoryInfo = null;
                }
            }
            if (isSystem)
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SystemDirectorySkipped(), FolderPath);
            return isSystem;
        }


        #endregion

        #region Common Methods
        /// <summary>
        /// Rebuilds driveMappings from the machine's drives, pairing each drive name that
        /// FileInspector can resolve with its mapped network path. If enumeration throws partway
        /// through, the entries added so far are kept and the error is logged.
        /// </summary>
        private void LoadDriveMap()
        {
            // A new dictionary is created on each call, so old mappings never survive a reload.
            // ResolveMappedPath and FindAlternatePaths read this field.
            driveMappings = new Dictionary<string, string>();
            try
            {
                string mappedPath;
                foreach (DriveInfo drive in DriveInfo.GetDrives())
                {
                    mappedPath = String.Empty;
                    // mappedPath is reset for each drive, so a failed lookup cannot carry the
                    // previous drive's value forward. Drives that cannot be resolved are left out.
                    if (FileInspector.TryGetMappedPath(drive, ref mappedPath))
                        driveMappings.Add(drive.Name, mappedPath);
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LoadDriveMapError(), ex.Message);
            }
        }

        /// <summary>
        /// Rewrites a drive-letter path to its mapped network form using driveMappings. It returns
        /// an empty string when the root is not a mapped three-character drive root, when
        /// LoadDriveMap has not run, or when the path cannot be parsed.
        /// </summary>
        public string ResolveMappedPath(string FilePath)
        {
            DirectoryInfo directoryInfo = null;
            string rootPath = String.Empty;
            string retValue = String.Empty;
            try
            {
                directoryInfo = new DirectoryInfo(FilePath);
                rootPath = directoryInfo.Root.FullName;
                // A three-character root such as "C:\" is a drive root. Network (UNC) roots are
                // longer and never match this check.
                if (rootPath.Length == 3 && rootPath.EndsWith(ResourceStrings.DriveRootSuffix()) && driveMappings != null && driveMappings.ContainsKey(rootPath))
                {
                    retValue = driveMappings[rootPath];
                    // The mapped path is given a trailing separator so it can replace the drive
                    // root, which also ends in one, without joining two path segments together.
                    if (!retValue.EndsWith(ResourceStrings.UncPathSeparator()))
                        retValue += ResourceStrings.UncPathSeparator();
                    // The drive root is replaced with the mapped prefix, and the rest of the path
                    // is kept as it is.
                    retValue = FilePath.Replace(rootPath, retValue);
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ResolveMappedPathError(), ex.Message);
            }
            return retValue;
        }

        /// <summary>
        /// Does the reverse of ResolveMappedPath: for a network path, it lists the drive-letter
        /// forms of every mapped drive whose mapped path equals the path's root, ignoring case. A
        /// drive-letter path, a missing map, or a parse error gives an empty array.
        /// </summary>
        public string[] FindAlternatePaths(string FilePath)
        {
            List<string> paths = new List<string>();
            DirectoryInfo directoryInfo = null;
            string rootPath = String.Empty;
            try
            {
                directoryInfo = new DirectoryInfo(FilePath);
                rootPath = directoryInfo.Root.FullName;
                // Only roots with the UNC prefix are checked; local drive paths fall through to an
                // empty result.
                if (rootPath.StartsWith(ResourceStrings.UncPrefix()) && driveMappings != null)
                {
                    string mappedPath;
                    foreach (string driveName in driveMappings.Keys)
                    {
                        mappedPath = driveMappings[driveName];
                        // Several drives can map to the same share, so every matching drive adds
                        // its own path.
                        if (String.Equals(rootPath, mappedPath, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Only the first two characters of the drive name are used, for
                            // example "Z:" from "Z:\", so the separator after the share root stays
                            // in the path.
                            mappedPath = FilePath.Replace(rootPath, driveName.Substring(0, 2));
                            paths.Add(mappedPath);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FindAlternatePathsError(), ex.Message);
            }
            return paths.ToArray();
        }

        /// <summary>
        /// Finds the metadata rows for a file by selecting on rows with the filter format. It tries
        /// the path as given, then the mapped network form, then each drive-letter alternate, and
        /// stops at the first non-empty result. It returns null when rows is not loaded.
        /// </summary>
        private DataRow[] FindMetadataRows(string DestinationFile)
        {
            DataRow[] rws = null;
            try
            {
                if (rows != null)
                {
                    // The path is passed through the CSV formatter before it is inserted into the
                    // filter, and every lookup below does the same.
                    rws = rows.Select(String.Format(ResourceStrings.DataTableFilterFormat(), ListValueSplitter.CsvFormatter.Convert(DestinationFile)));
                    if (rws != null && rws.Length == 0)
                    {
                        // The mapped form is tried only when the direct lookup found nothing. An
                        // empty result from ResolveMappedPath skips this lookup.
                        var tempLocation = ResolveMappedPath(DestinationFile);
                        if (!String.IsNullOrEmpty(tempLocation))
                        {
                            rws = rows.Select(String.Format(ResourceStrings.DataTableFilterFormat(), ListValueSplitter.CsvFormatter.Convert(tempLocation)));
                        }

                        // Alternate drive-letter paths are the last fallback. The loop stops at
                        // the first path that matches at least one row.
                        if (rws != null && rws.Length == 0)
                        {
                            // If no alternate matches, rws keeps the empty array from the last
                            // select, so the caller gets an empty array rather than null.
                            string[] PartialsLocation = FindAlternatePaths(DestinationFile);
                            foreach (var tempTempLocation in PartialsLocation)
                            {
                                rws = rows.Select(String.Format(ResourceStrings.DataTableFilterFormat(), ListValueSplitter.CsvFormatter.Convert(tempTempLocation)));
                                if (rws != null && rws.Length > 0)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A bad filter expression is logged, and the method returns whatever rws held
                // before the error, which may be null.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ErrorOccuredOnGetCurrentFileRow(), ex.Message);
            }
            return rws;
        }
        #endregion



    }
}
