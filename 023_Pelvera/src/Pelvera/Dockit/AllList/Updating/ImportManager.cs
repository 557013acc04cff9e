/*
 * Decides whether one import item may proceed under the configured metadata rules, copies a source
 * DataRow's values into SharePoint list columns, saves those values with the needed check-in,
 * check-out or version handling, and uploads backup files or folders into the item's library. The
 * methods share the instance's result fields: iErrCode, sExcep, ImportIssueLogUpdate and the
 * issue-logging text are written here and read by the rest of the class.
 * ValidateMetaDataForItemInFacade decides whether the item goes on.
 * UpdateMetadataColumnsFromDataRow clears IsUpdateItemWithCheckInAndCheckOut and then sends each
 * column through ProcessMetadataRules, which can raise that flag again for UpdateMetaDataRules to
 * read. UpdateBackupFileInformation walks the listed paths and sends each file through
 * UploadSingleFile, which reports success with an empty string.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Web.Services.Protocols;
using System.Globalization;
using System.IO;

using Microsoft.SharePoint.Client;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Logging.ImportIssueLog;
using Pelvera.Windows.Application.Usage;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Data.ImportManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Permissions;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.BackupRestore;
using Pelvera.SharePoint.Remoting.Conversion;
using System.Web;
using Pelvera.Windows.Application.Text;
using System.Security.Cryptography;

using CommonUtil = Pelvera.Windows.Application.Serialization.ObjectSerializationUtility;
using CommonText = Pelvera.Windows.Application.Text;
using CommonPath = Pelvera.Windows.Application.IO.CommonPath;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Updating.DocKITCommon;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class ImportManager : PelveraImportManagerBase
    {
        #region Private Methods 2010 2013

        /// <summary>
        /// Flags the item and extends the issue-logging text for each required list column that the
        /// rule item maps, that has no LCDisplayName, that is not a folder-hierarchy column, and
        /// whose value in objMetadataRuleItem is null or empty. Each match appends an identifier,
        /// the column's display name and a value marker, with PathSeparator between segments, so
        /// two empty required columns give two segments. Errors while walking the columns are
        /// logged and not rethrown.
        /// </summary>
        private void UpdateFolderHierarchy(SPMetadataColumns objMetadataRuleItem)
        {
            // A non-empty log first gets a trailing separator, so the next appended segment starts
            // after it.
            if (this.IssueLoggingColumnvalue != string.Empty)
            {
                if (!this.IssueLoggingColumnvalue.EndsWith(ImportConstants.PathSeparator))
                {
                    this.IssueLoggingColumnvalue += ImportConstants.PathSeparator;
                }
            }

            // The instance's own MetadataRuleItem decides which columns belong to the rule; the
            // parameter supplies the values that are checked.
            if (this.MetadataRuleItem != null)
            {
                try
                {
                    foreach (SPColInformation spColumn in this.ListSettings.GetSPListColumns())
                    {
                        // IsFieldValueExist returns true for a missing or empty value, so this
                        // test selects required columns that have no value.
                        if (spColumn != null && spColumn.Required && this.MetadataRuleItem.spListColInfo.Contains(spColumn.DestinationColumnName) &&
                            spColumn.LCDisplayName == string.Empty && !this.MetadataRuleColumns.FolderHierarchyColumns.ContainsValue(spColumn) &&
                            objMetadataRuleItem != null && IsFieldValueExist(objMetadataRuleItem, spColumn.DestinationColumnName))
                        {
                            // A missing required value raises the same flag as a duplicate key,
                            // and that flag later makes ValidateMetaDataForItemInFacade reject the
                            // item with code -800.
                            this.IsDuplicateKeyItemsFound = true;
                            // The separator is checked again for each column because each earlier
                            // match leaves the text ending in a value marker, not a separator.
                            if (this.IssueLoggingColumnvalue != string.Empty && !this.IssueLoggingColumnvalue.EndsWith(ImportConstants.PathSeparator))
                            {
                                this.IssueLoggingColumnvalue += ImportConstants.PathSeparator;
                            }
                            this.IssueLoggingColumnvalue += ImportConstants.MetaDataIdentifier + spColumn.ColumnDisplayName + ImportConstants.FiledValueIdentifier;
                            // Once set, the update-process flag stays true for the rest of the
                            // item.
                            this.IssueLoggingValuesUpdateProcess = this.IssueLoggingValuesUpdateProcess || this.IssueLoggingColumnvalue != string.Empty;
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory2, ImportConstants.UpdateFolderHierarchyProcess, new object[] { ImportConstants.mess28, ex.Message });
                }
            }
        }

        /// <summary>
        /// Returns true when the value is absent. A null entry, an empty string after ToString, or
        /// any exception while reading the key all count as absent; an exception is also logged.
        /// </summary>
        private bool IsFieldValueExist(SPMetadataColumns objMetadataRuleItem, string spColName)
        {
            bool returnValue = true;
            try
            {
                returnValue = objMetadataRuleItem.MetadataRuleKeyValue[spColName] == null || string.IsNullOrEmpty(objMetadataRuleItem.MetadataRuleKeyValue[spColName].ToString());
            }
            catch (System.Exception ex)
            {
                returnValue = true;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.FolderHierarchyProcess, ImportConstants.mess29, ex.Message);
            }
            return returnValue;
        }

        /// <summary>
        /// Runs the per-item preparation steps, evaluates the metadata rules and returns true only
        /// when the item passed the rules and no duplicate-key flag was raised. Before returning
        /// false it has already set the error code, message and issue log for the item, updated the
        /// status of unmapped columns and separated metadata from other columns.
        /// </summary>
        private bool ValidateMetaDataForItemInFacade(SPMetadataColumns keyFields, string FacadeList)
        {
            // The preparation steps run in a fixed order: system data, field values, time-zone
            // offset, column mapping, column split and query table. UpdateFolderHierarchy runs
            // after them and may raise the duplicate-key flag before any rule is checked.
            LoadSystemInformation();
            UpdateFieldValueWithDataRow(keyFields);
            UpdateTimeZoneOffset(keyFields);
            UpdateColumnMappingInformationSettings();
            GetMetadataColumnsAndOtherColumns(keyFields, FacadeList);
            InitializeIqueryDataTable();
            UpdateFolderHierarchy(keyFields);
            // Starts as ErrorOccurred. When rules are enabled but no rule processing is required,
            // the item therefore falls into the error branch below with code -704.
            MetadataRuleValidationResult returnValue = MetadataRuleValidationResult.ErrorOccurred;

            string importIssueLog = "";
            // With neither rule validation nor hierarchy import enabled, the item passes without
            // any rule check.
            if (this.ValidateMetaDataRules || this.ImportItemForHierarchyColumn)
            {
                if (this.MetaDataRuleProcessRequired)
                {
                    returnValue = ValidateMetaDataRulesWithListItem(out importIssueLog);
                    // A satisfied rule lets the item through only when the settings that govern
                    // the action, as on a no-match, import on a satisfied rule.
                    if (returnValue == MetadataRuleValidationResult.Satisfied)
                    {
                        // The delete-rule setting applies only to a stored-procedure request that
                        // deletes the item; every other combination reads the update-rule setting.
                        if ((this.RequestInformation.Query == ImportConstants.ExecuteSQLStoredProcedure && this.ItemAction == ItemActionOptions.Delete) ? this.MetaDataRuleSettings.DeleteRuleSettings.ImportIfRuleSatisfied : this.MetaDataRuleSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            this.ConnectorItemValidation = true;
                        }
                    }
                    else if (returnValue == MetadataRuleValidationResult.NoMatch)
                    {
                        // On no match the same setting is read the other way round: import goes
                        // ahead when ImportIfRuleSatisfied is false. For example, a
                        // stored-procedure delete with DeleteRuleSettings.ImportIfRuleSatisfied
                        // false passes here, while a plain update with
                        // UpdateRuleSettings.ImportIfRuleSatisfied true does not.
                        if (this.RequestInformation.Query == ImportConstants.ExecuteSQLStoredProcedure)
                        {
                            if (this.ItemAction == ItemActionOptions.Delete)
                            {
                                if (!this.MetaDataRuleSettings.DeleteRuleSettings.ImportIfRuleSatisfied)
                                {
                                    this.ConnectorItemValidation = true;
                                }
                            }
                            else if (!this.MetaDataRuleSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                            {
                                this.ConnectorItemValidation = true;
                            }
                        }
                        else if (!this.MetaDataRuleSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            this.ConnectorItemValidation = true;
                        }
                    }
                    else if (returnValue == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        this.ConnectorItemValidation = false;
                    }
                }
                else
                {
                    // Rules are required by the settings but not processed. This counts as a
                    // rejection and keeps the ErrorOccurred result.
                    this.ConnectorItemValidation = false;
                }
            }
            else
            {
                this.ConnectorItemValidation = true;
            }

            if (!this.ConnectorItemValidation)
            {
                // A rule evaluation error counts as an error with code -704. The issue log comes
                // from the rule evaluation when it ran, otherwise from the instance's
                // ImportIssueLog.
                if (returnValue == MetadataRuleValidationResult.ErrorOccurred)
                {
                    this.iErrCode = -704;
                    this.iErrCnt++;
                    if (this.ItemAction == ItemActionOptions.Delete || this.ItemAction == ItemActionOptions.DeleteAll)
                    {
                        this.sExcep = "Skipped (No match for the rule Delete Rule Failed";
                    }
                    else
                    {
                        this.sExcep = "Skipped (No match for the rule Failed";
                    }

                    if (this.MetaDataRuleProcessRequired)
                    {
                        this.ImportIssueLogUpdate = importIssueLog;
                    }
                    else
                    {
                        this.ImportIssueLogUpdate = this.ImportIssueLog;
                    }
                }
                else
                {

                    // A rejection by rule outcome is not counted as an error. It records the key
                    // field's value, code 20 and a success-worded message for the action, and
                    // increments iLookCnt. keyFields.FieldValue must be non-null here, or ToString
                    // throws.
                    this.sLookUpValue = keyFields.FieldValue.ToString();
                    this.iErrCode = 20;
                    if (this.ItemAction == ItemActionOptions.Delete || this.ItemAction == ItemActionOptions.DeleteAll)
                    {
                        this.sExcep = "Successfully deleted";
                    }
                    else
                    {
                        this.sExcep = "Successfully Imported";
                    }
                    this.iLookCnt++;
                }
            }

            // These column updates run for every item, whether it passed or was rejected.
            // Hierarchy, remote hierarchy, facade, issue-logging, backup and version-tracking
            // values are all handed to UpdateFolderHierarchyColumnAndValue before the result is
            // decided.
            UpdateFolderHierarchyColumnAndValue(this.IqueryDataTable, this.FolderHierarchyColumnName);
            UpdateFolderHierarchyColumnAndValue(this.RemoteFolderHierarchyName, this.RemoteFolderHierarchyColumn);
            UpdateFolderHierarchyColumnAndValue(this.FacadeColumnTitle, this.FacadeColumnValue);
            UpdateFolderHierarchyColumnAndValue(this.IssueLoggingColumnName, this.IssueLoggingColumnText);
            UpdateFolderHierarchyColumnAndValue(this.BackupFileInformationColumn, this.BackupFileInformationColumnValue);
            UpdateFolderHierarchyColumnAndValue(this.VersionTrackingColumn, this.VersionTrackingColumnValue);

            // Issue logging happens at this point only when it is on, is not deferred until after
            // the item update, and a source table exists. Rejected or duplicate items get the
            // DCImportLogItem entry; passing items get the updated entry.
            if (this.IssueLoggingValuesUpdateProcess && !this.DcImportLogUpdateAfterItemUpdation && this.SourceDataTable != null)
            {
                if (!this.ConnectorItemValidation || this.IsDuplicateKeyItemsFound || this.IsDuplicateKeyFieldsFound)
                {
                    IssueLoggingColumnvalue = LogImportIssues(ImportConstants.DCImportLogItem, IssueLoggingColumnvalue);
                }
                else
                {
                    IssueLoggingColumnvalue = LogImportIssues(ImportConstants.DCImportLogItemUpdated, IssueLoggingColumnvalue);
                }
            }

            // The issue-logging text is appended to ImportIssueLogUpdate after a
            // ColumnValueSeperator and the DcLogColumn marker. For example, an existing log A
            // becomes A, then the separator, the marker and the text. When logging is deferred,
            // MoreLogValuesUpdate is raised once and stays set.
            if (this.IssueLoggingValuesUpdateProcess && IssueLoggingColumnvalue != string.Empty)
            {
                if (!this.MoreLogValuesUpdate && DcImportLogUpdateAfterItemUpdation)
                {
                    this.MoreLogValuesUpdate = true;
                }
                if (this.ImportIssueLogUpdate != string.Empty && !this.ImportIssueLogUpdate.EndsWith(ImportConstants.ColumnValueSeperator))
                {
                    this.ImportIssueLogUpdate += ImportConstants.ColumnValueSeperator;
                }
                this.ImportIssueLogUpdate = this.ImportIssueLogUpdate + ImportConstants.DcLogColumn + IssueLoggingColumnvalue;
                UpdateImportIssueLoggingValues(this.ImportIssueLogcolumn, IssueLoggingColumnvalue);
            }

            // A rejection or a failure in issue logging ends here. It first runs the same column
            // cleanup as the duplicate branch.
            if (!this.ConnectorItemValidation || this.ImportIssueLoggingErrorOccured)
            {
                UpdateStatusofUnMappedColumns();
                SeperateMetadataAndOtherColumns();
                return false;
            }

            // The duplicate branch replaces the whole issue log with LogForDuplicateCheck,
            // discarding the text appended above, and clears FolderHierarchyRequired.
            if (this.IsDuplicateKeyItemsFound)
            {
                this.iErrCnt++;
                this.iErrCode = -800;
                this.sExcep = ImportConstants.DuplicateCheckMessage;
                this.ImportIssueLogUpdate = ImportConstants.LogForDuplicateCheck;
                this.FolderHierarchyRequired = string.Empty;
                UpdateStatusofUnMappedColumns();
                SeperateMetadataAndOtherColumns();
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Uploads every file or folder listed in FileOrFolderPath, a semicolon-separated list,
        /// into the item's library and adds to TotalBackupSize and TotalBackupFileSizeCompleted.
        /// Failures from single paths are joined one per line and written once to the issue log and
        /// the error log; exceptions are logged and not rethrown. The list connection is opened
        /// once for all paths and closed in finally only if it opened.
        /// </summary>
        private void UpdateBackupFileInformation(SPMetadataColumns objMetadataRuleItem)
        {
            System.IO.FileInfo oFile = null;
            System.IO.DirectoryInfo directoryInfo = null;
            StringBuilder sb = new StringBuilder();
            string exceptionMessage = "";
            string fileAndFolderError = string.Empty;
            bool connect = false;
            try
            {
                if (!string.IsNullOrEmpty(this.FileOrFolderPath))
                {
                    // Versions are suppressed during upload when the list keeps versions, unless
                    // the settings ask to add attachments regardless of versions.
                    bool suppressVersions = objMetadataRuleItem.IsVersionEnabled() && !this.MetaDataRuleSettings.FileOptions.AddAttachmentRegardlessOfVersions;
                    connect = objMetadataRuleItem.TestAndConnectToList(suppressVersions);
                    if (connect)
                    {
                        // Empty segments, such as the one after a trailing semicolon, are skipped.
                        string[] fileAndFolderArr = this.FileOrFolderPath.Split(';');
                        foreach (string pathVal in fileAndFolderArr)
                        {
                            if (!string.IsNullOrEmpty(pathVal))
                            {
                                directoryInfo = new System.IO.DirectoryInfo(pathVal);
                                if (directoryInfo != null && directoryInfo.Exists)
                                {
                                    // The size counts files in all subfolders but skips files with
                                    // the System attribute, while the upload below sends every
                                    // file that GetFiles returns. For example, two ordinary files
                                    // of 100 and 300 bytes add 400.
                                    this.TotalBackupSize += (from file in new System.IO.DirectoryInfo(pathVal).EnumerateFiles(ImportConstants.AllFiles, System.IO.SearchOption.AllDirectories)
                                                             where (file.Attributes & System.IO.FileAttributes.System) != System.IO.FileAttributes.System && file.Directory != null
                                                             select file.Length).Sum();

                                    UpLoadFilesToLibraryOrFolder(objMetadataRuleItem, directoryInfo.FullName, out exceptionMessage);
                                    if (string.IsNullOrEmpty(exceptionMessage))
                                    {
                                        // The folder is enumerated again after the upload, and its
                                        // size counts as completed only when no file failed. A
                                        // single failure leaves the whole folder out of the
                                        // completed total.
                                        this.TotalBackupFileSizeCompleted += (from file in new System.IO.DirectoryInfo(pathVal).EnumerateFiles(ImportConstants.AllFiles, System.IO.SearchOption.AllDirectories)
                                                                              where (file.Attributes & System.IO.FileAttributes.System) != System.IO.FileAttributes.System && file.Directory != null
                                                                              select file.Length).Sum();
                                    }
                                    if (!string.IsNullOrEmpty(exceptionMessage))
                                    {
                                        sb.AppendLine(exceptionMessage);
                                    }
                                }
                                else
                                {
                                    // Anything that is not an existing directory is treated as a
                                    // file. A missing file adds no size, and its failure text is
                                    // collected while the remaining paths continue.
                                    oFile = new System.IO.FileInfo(pathVal);
                                    this.TotalBackupSize += oFile.Exists ? oFile.Length : 0;
                                    fileAndFolderError = UploadSingleFile(objMetadataRuleItem, oFile);
                                    if (string.IsNullOrEmpty(fileAndFolderError))
                                    {
                                        // Reached only when UploadSingleFile returned no text,
                                        // which happens only for an existing file, so Length is
                                        // never read for a missing one.
                                        this.TotalBackupFileSizeCompleted += oFile.Length;
                                    }
                                    if (!string.IsNullOrEmpty(fileAndFolderError))
                                    {
                                        sb.AppendLine(fileAndFolderError);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // A failed connection skips every path and logs a single issue.
                        this.ImportIssueLogUpdate = LogImportIssues(this.ImportIssueLogUpdate, ImportConstants.UnableToConnectToTheDocument);
                    }
                    // Errors gathered from all paths get the ErrorUploadingFile prefix once and go
                    // to both logs together.
                    if (sb.Length > 0)
                    {
                        this.ImportIssueLogUpdate = LogImportIssues(this.ImportIssueLogUpdate, ImportConstants.ErrorUploadingFile + sb.ToString());
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.UploadFilesOrFolderProcess, this.ImportIssueLogUpdate);
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.UploadFilesOrFolderProcess, ex.Message);
            }
            finally
            {
                oFile = null;
                directoryInfo = null;
                // Only a connection that TestAndConnectToList opened is closed. connect stays
                // false if the path list was empty or an exception came first.
                if (connect)
                {
                    objMetadataRuleItem.DisconnectList();
                }
            }
        }

        /// <summary>
        /// Uploads all files under directoryPath, one at a time, and returns their failure texts
        /// joined one per line, or an empty string when all succeeded. An empty directory returns
        /// NameRestriction and logs the path with the library title; an exception returns its
        /// message. The out value is assigned on every path.
        /// </summary>
        private void UpLoadFilesToLibraryOrFolder(SPMetadataColumns objMetadataRuleItem, string directoryPath, out string exceptionMessage)
        {
            string[] fileInfoArray = null;
            string excepMessage = string.Empty;
            System.IO.FileInfo oFile = null;
            StringBuilder stringBuilder = new StringBuilder();
            try
            {
                // Directory.GetFiles with all directories returns files inside the folder and
                // in its subfolders.
                fileInfoArray = System.IO.Directory.GetFiles(directoryPath, ImportConstants.AllFiles, System.IO.SearchOption.AllDirectories);
                exceptionMessage = string.Empty;
                if (fileInfoArray != null && fileInfoArray.Length > 0)
                {
                    foreach (string filePath in fileInfoArray)
                    {
                        oFile = new System.IO.FileInfo(filePath);
                        excepMessage = UploadSingleFile(objMetadataRuleItem, oFile);
                        if (!string.IsNullOrEmpty(excepMessage))
                        {
                            stringBuilder.AppendLine(excepMessage);
                        }
                    }
                    exceptionMessage = stringBuilder.ToString();
                }
                else
                {
                    exceptionMessage = ImportConstants.NameRestriction;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.CheckOutProcess, new object[] { ImportConstants.NameRestriction, directoryPath, objMetadataRuleItem.GetSPLibraryTitle() });
                }
            }
            catch (System.Exception ex)
            {
                exceptionMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory2, ImportConstants.CheckOutProcess, ex.Message);
            }
        }

        /// <summary>
        /// Uploads one file to the item's library and returns an empty string on success, or
        /// otherwise a failure text naming the file. The file is opened for reading with ReadWrite
        /// sharing, so a file another process has open can still be read. Each successful upload
        /// adds one file and its size to the product statistics and saves them at once.
        /// </summary>
        private string UploadSingleFile(SPMetadataColumns objMetadataRuleItem, System.IO.FileInfo oFile)
        {
            FileStream fs = null;
            string retValString = string.Empty;
            byte[] byteArrFile = null;
            double fileSize = 0;
            try
            {
                if (oFile != null && oFile.Exists)
                {
                    using (fs = System.IO.File.Open(oFile.FullName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
                    {
                        fileSize = fs.Length;
                        // ReadBytes takes an int count, so only files smaller than int.MaxValue
                        // bytes, about 2 GB, use the in-memory HTTP upload, and only once the list
                        // connection is complete. A 3 GB file, or a list that is not connected,
                        // goes to the stream upload instead.
                        if ((int.MaxValue > fs.Length) && this.IsListConnectionCompleted)
                        {
                            using (System.IO.BinaryReader fileBinaryReader = new System.IO.BinaryReader(fs))
                            {
                                byteArrFile = fileBinaryReader.ReadBytes((int)fs.Length);

                                retValString = HttpClientUtility.UploadSingleFile(objMetadataRuleItem, oFile.Name, byteArrFile);
                                if (!string.IsNullOrEmpty(retValString))
                                {
                                    // A non-empty result is tagged with the file name between
                                    // OffSpace and OffSpaceClose, so the joined failure list shows
                                    // which file failed.
                                    retValString = retValString + ImportConstants.OffSpace + oFile.Name + ImportConstants.OffSpaceClose;
                                }
                                byteArrFile = null;
                            }
                        }
                        else
                        {
                            retValString = objMetadataRuleItem.UploadSingleFile(oFile.Name, fs);
                            if (!string.IsNullOrEmpty(retValString))
                            {
                                retValString = retValString + ImportConstants.OffSpace + oFile.Name + ImportConstants.OffSpaceClose;
                            }
                        }
                    }
                    if (!string.IsNullOrEmpty(retValString))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.FilePathLabelText, new object[] { retValString, oFile.FullName, objMetadataRuleItem.GetSPLibraryTitle() });
                    }
                    else
                    {
                        ProductStatisticsManager.CreateInstance();
                        ProductStatisticsManager.IncrementFileCount(this.FileUsageKey, this.RequestInformation.Query, fileSize, 1, this.MetaDataRuleSettings.GetProductUsageSettingsClone());
                        ProductStatisticsManager.Save();
                    }
                }
                else
                {
                    // A missing file is reported by its quoted full path, and no upload is
                    // attempted.
                    retValString = ImportConstants.OffSpace + StringFormat.Quotes(oFile.FullName) + ImportConstants.OffSpaceClose;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.FilePathLabelText, new object[] { ImportConstants.mess26, oFile.FullName, objMetadataRuleItem.GetSPLibraryTitle() });
                }
            }
            catch (System.Exception ex)
            {
                // Exception text is built in the same style, so every failure returns non-empty
                // text and callers only need to test for empty.
                retValString = ImportConstants.UploadingFile + StringFormat.Quotes(oFile.FullName) + ImportConstants.mess27 + ex.Message + ImportConstants.OffSpaceClose;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.FilePathLabelText, new object[] { ex.Message, oFile.FullName, objMetadataRuleItem.GetSPLibraryTitle() });
            }
            finally
            {
                if (fs != null)
                {
                    fs.Dispose();
                    fs.Close();
                    fs = null;
                }
                oFile = null;
            }
            return retValString;
        }

        /// <summary>
        /// Writes the facade reference column on the item and returns false only when that write
        /// fails or throws. An empty column name returns true with nothing done; a name containing
        /// the FacadeColumnError marker logs that it does not exist in the list and still returns
        /// true. On failure the finally block sets code -705 and the facade error message, and adds
        /// any exception text to the issue log; a plain false from AddReferenceColumnVaue adds no
        /// text.
        /// </summary>
        private bool UpdateFacadeColumnAndValue(SPMetadataColumns objMetadataRuleItem, string FacadeColumn)
        {
            bool returnValue = true;
            string exceptionMessage = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(FacadeColumn))
                {
                    if (FacadeColumn.Contains(ImportConstants.FacadeColumnError))
                    {
                        this.ImportIssueLogUpdate = LogImportIssues(ImportConstants.UpdateFacadeColumnAndValue + StringFormat.Quotes(FacadeColumn) + ImportConstants.NotExistInList, this.ImportIssueLogUpdate);
                    }
                    else
                    {
                        returnValue = objMetadataRuleItem.AddReferenceColumnVaue(FacadeColumn);
                        if (returnValue)
                        {
                            this.sExcep = ImportConstants.SuccessUpdatingFacade + StringFormat.Quotes(FacadeColumn);
                        }
                    }
                }
            }
            catch (SoapException ex)
            {
                // A SOAP fault's detail text is used when present, in place of its general
                // message.
                exceptionMessage = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                returnValue = false;
            }
            catch (System.Exception ex)
            {
                exceptionMessage = ex.Message;
                returnValue = false;
            }
            finally
            {
                if (!returnValue)
                {
                    this.iErrCode = -705;
                    this.sExcep = ImportConstants.FacadeUpdateError + StringFormat.Quotes(FacadeColumn);
                    if (exceptionMessage != string.Empty)
                    {
                        this.ImportIssueLogUpdate = LogImportIssues(this.ImportIssueLogUpdate, exceptionMessage);
                    }
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Saves the item's metadata and returns whether the save reported success; an exception
        /// returns false with its message in exceptionMsg, which is cleared first. Lists at
        /// SPServer2010 or later use the client-side HTTP updates when the list is connected and
        /// the client object model is supported, and otherwise UploadMetaData with check-in. Older
        /// lists use the check-in or check-out helpers and then UpdateCheckInorCheckOutProcess. The
        /// HTTP branches leave the result true and record ListItemId.
        /// </summary>
        private bool UpdateMetaDataRules(SPMetadataColumns objMetadataRuleItem, ref string exceptionMsg)
        {
            bool returnValue = true;
            exceptionMsg = string.Empty;
            try
            {
                // The enum values are compared as integers, so any version numbered at or above
                // SPServer2010 takes the first branch.
                if ((int)this.ListSettings.RequestManager.RequestInformation.Version >= (int)KitVersions.SPServer2010)
                {
                    SPMetadataUpdateDetails metdataUpdateDetails = GetSPMetadataUpdateDetails(objMetadataRuleItem);
                    // The special update path is needed when versions must be suppressed, when a
                    // mapping-folder column set IsUpdateItemWithCheckInAndCheckOut in
                    // ProcessMetadataRules, or when GetSPMetadataUpdateDetails reports an update
                    // type other than UpdateNone. Otherwise a plain UploadMetaData is enough.
                    if (this.MetaDataRuleSettings.FileOptions.VersionSuppressRequired || this.IsUpdateItemWithCheckInAndCheckOut || metdataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                    {
                        if (this.IsListConnectionCompleted && this.IsClientOMSupported)
                        {
                            // Lists with versioning and approval need the check-in or check-out
                            // update; all others take the metadata-only update.
                            if (objMetadataRuleItem.GetSPVersionAndApprovalEnabled())
                            {
                                HttpClientUtility.UpdateWithCheckInOrCheckOutOnly(objMetadataRuleItem, this.MetaDataRuleSettings.FileOptions.VersionSuppressRequired, metdataUpdateDetails);
                                this.ListItemId = objMetadataRuleItem.GetSPListItemId();
                            }
                            else
                            {
                                HttpClientUtility.UpdateOnlyMetaDataNoOtherProperties(objMetadataRuleItem, true, metdataUpdateDetails);
                                this.ListItemId = objMetadataRuleItem.GetSPListItemId();
                            }
                        }
                        else
                        {
                            objMetadataRuleItem.SetVersionSuppressionRequired(this.MetaDataRuleSettings.FileOptions.VersionSuppressRequired);
                            returnValue = objMetadataRuleItem.UploadMetaData();
                            objMetadataRuleItem.CheckinListItem();
                        }
                    }
                    else
                    {
                        returnValue = objMetadataRuleItem.UploadMetaData();
                    }
                }
                else if (this.IsListConnectionCompleted)
                {
                    // On older servers the check-in or check-out helper is used alone when
                    // versioning, approval and suppression are all on. A check-in-and-check-out
                    // update first uploads the metadata and then runs the helper.
                    if (objMetadataRuleItem.GetSPVersionAndApprovalEnabled() && this.MetaDataRuleSettings.FileOptions.VersionSuppressRequired)
                    {
                        HttpClientUtility.UpdateWithCheckInOrCheckOutOnly(objMetadataRuleItem, true);
                    }
                    else if (this.IsUpdateItemWithCheckInAndCheckOut)
                    {
                        returnValue = objMetadataRuleItem.UploadMetaData();
                        HttpClientUtility.UpdateWithCheckInOrCheckOutOnly(objMetadataRuleItem, true);
                    }
                    else
                    {
                        objMetadataRuleItem.SetVersionSuppressionRequired(this.MetaDataRuleSettings.FileOptions.VersionSuppressRequired);
                        returnValue = objMetadataRuleItem.UploadMetaData();
                        objMetadataRuleItem.CheckinListItem();
                    }
                    UpdateCheckInorCheckOutProcess(objMetadataRuleItem);
                }
                else
                {
                    returnValue = objMetadataRuleItem.UploadMetaData();
                }
                // The facade column is written only after a successful save, and its name is then
                // cleared so it is not written twice for this item. Its own result does not change
                // the return value.
                if (returnValue)
                {
                    UpdateFacadeColumnAndValue(objMetadataRuleItem, this.FacadeColumnName);
                    this.FacadeColumnName = string.Empty;
                }
            }
            catch (System.Exception ex)
            {
                exceptionMsg = ex.Message;
                returnValue = false;
            }
            return returnValue;
        }

        /// <summary>
        /// Converts newValue for one destination column according to its type, stores the result on
        /// spMetadataCol, passes the formatted value out through returnColValue and returns error
        /// text, which is empty on success. Mapping-folder, lookup and image columns have their own
        /// handlers. Every other type goes through GetColumnValue, after date columns are marked
        /// local and number formatting is prepared. Exceptions are logged and their message
        /// returned.
        /// </summary>
        private string ProcessMetadataRules(SPMetadataColumns spMetadataCol, SPColInformation spColInfo, string newValue, out string returnColValue)
        {
            string customValue = string.Empty;
            string exceptionMessage = string.Empty;
            returnColValue = string.Empty;
            try
            {
                if (spColInfo.DestinationColumnType == SPColumnTypes.MappingFolderType)
                {
                    // Raising this flag makes UpdateMetaDataRules take the check-in and check-out
                    // update path for the item.
                    this.IsUpdateItemWithCheckInAndCheckOut = true;
                    exceptionMessage = UpdateMapingFolderPath(spMetadataCol, spColInfo, newValue, out returnColValue);
                }
                else if (spColInfo.DestinationColumnType == SPColumnTypes.SPFieldTypeLookup || spColInfo.DestinationColumnType == SPColumnTypes.SPFieldTypeMultiLookup)
                {
                    exceptionMessage = UpdateLookUpColumns(spMetadataCol, spColInfo, newValue, out returnColValue);
                }
                else if (spColInfo.DestinationColumnType == SPColumnTypes.SPFieldTypeImage)
                {
                    exceptionMessage = UpdateImage(newValue, out returnColValue);
                    if (!string.IsNullOrEmpty(exceptionMessage))
                    {
                        exceptionMessage = exceptionMessage + ImportConstants.ImageProcessLog;
                    }
                    // The image value is stored with ImageCustomValuePrefix even when UpdateImage
                    // reported an error.
                    customValue = ImportConstants.ImageCustomValuePrefix + returnColValue;
                    spMetadataCol.UpdateMetadataOrCustomValue(spColInfo.DestinationColumnName, customValue);
                }
                else
                {
                    string columnType = spColInfo.DestinationColumnType;
                    if (columnType == SPColumnTypes.SPFieldTypeDateTime || columnType == SPColumnTypes.SPFieldTypeDate || columnType == SPColumnTypes.SPFieldTypeDateOnly)
                    {
                        // Date columns are marked local, matching the local offset that
                        // UpdateMetadataColumnsFromDataRow sets for the whole row.
                        spMetadataCol.SetDateTimeKind(spColInfo.DestinationColumnName, DateTimeKind.Local);
                    }
                    else if (columnType == SPColumnTypes.SPFieldTypeNumber)
                    {
                        spMetadataCol.UpdateNumberFormat(spColInfo.DestinationColumnName);
                    }
                    exceptionMessage = spColInfo.GetColumnValue(newValue, ref returnColValue, ref customValue, false);
                    spMetadataCol.UpdateMetadataOrCustomValue(spColInfo, returnColValue);
                }
            }
            catch (System.Exception ex)
            {
                exceptionMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.mess32, ex.Message);
            }
            return exceptionMessage;
        }

        /// <summary>
        /// Decides whether the configured reference column, matched by display name regardless of
        /// case, is left out of the row update. New and overwritten items always write it; update
        /// and update-or-create skip it only when the list has versioning and approval enabled; any
        /// other action skips it. Columns other than the reference column, and any exception,
        /// return false.
        /// </summary>
        private bool IsReferenceColumnSkipped(SPMetadataColumns spMetadataCol, SPColInformation spColInfo)
        {
            try
            {
                if (spColInfo != null && string.Compare(this.MetaDataRuleSettings.Metadata.ReferenceColumn, spColInfo.ColumnDisplayName, true, CultureInfo.InvariantCulture) == 0)
                {
                    switch (this.ItemAction)
                    {
                        case ItemActionOptions.CreateNew:
                            return false;
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateOrCreate:
                            return spMetadataCol.GetSPVersionAndApprovalEnabled();
                        case ItemActionOptions.OverwriteItem:
                            return false;
                        default:
                            return true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.ReferenceColumnProcess, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Copies one source DataRow into spMetadataCol, for either the metadata columns or the
        /// other columns, and returns the collected issue-log text or an empty string. Each column
        /// is resolved to a value and converted by ProcessMetadataRules. A failed conversion is
        /// retried with the mapping default or with user and domain mappings, and the result is
        /// then recorded by UpdateValuesOnMetadata, which also sets isErrorOccurred. A failure in
        /// one column is logged and the loop moves on to the next.
        /// </summary>
        private string UpdateMetadataColumnsFromDataRow(SPMetadataColumns spMetadataCol, DataRow dataRow, out bool isErrorOccurred, bool isOtherColumns)
        {
            StringBuilder issueLog = new StringBuilder();
            isErrorOccurred = false;
            SPColInformation spColInfo = null;
            List<SPColInformation> processedColumns = new List<SPColInformation>();
            MappingColumns mappedColumn = null;
            string exceptionMessage = string.Empty;
            try
            {
                // The time-zone offset is set to local for the whole row and set back to UTC in
                // finally, even if the row fails.
                this.ListSettings.SetTimeZoneOffsetUpdated(DateTimeKind.Local);
                // Cleared for each row, so only a mapping-folder column in this row can ask
                // UpdateMetaDataRules for the check-in and check-out path.
                this.IsUpdateItemWithCheckInAndCheckOut = false;
                List<DataColumn> columns = null;
                if (isOtherColumns)
                {
                    columns = this.MetadataRuleColumns.OtherColumns;
                }
                else
                {
                    columns = this.MetadataRuleColumns.MetadataColumns;
                }

                foreach (DataColumn dataColumn in columns)
                {
                    try
                    {
                        spColInfo = this.MetadataRuleColumns.ColumnInformation[dataColumn];
                        // A column is skipped when it has no destination information, matches an
                        // excluded display or destination name, or targets a list column already
                        // filled by an earlier data column in this row. It is also skipped when it
                        // is the reference column to be left out or, for an SQL query request, is
                        // not among the query's columns. When two data columns map to the same
                        // destination, the first one wins.
                        if (spColInfo == null ||
                            string.Compare(ImportConstants.ExcludedDisplayColumn, spColInfo.ColumnDisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn1, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn2, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn3, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn4, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn5, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn6, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn7, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn8, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn9, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(ImportConstants.ExcludedColumn10, spColInfo.DestinationColumnName, true, CultureInfo.InvariantCulture) == 0 ||
                            processedColumns.Contains(spColInfo) ||
                            IsReferenceColumnSkipped(spMetadataCol, spColInfo) ||
                            (this.RequestInformation.Query == ImportConstants.ExecuteSQLQuery && !this.QueryColumns.Contains(dataColumn)))
                        {
                            continue;
                        }

                        processedColumns.Add(spColInfo);
                        mappedColumn = null;
                        string columnValue = string.Empty;
                        if (this.RequestInformation.Query == ImportConstants.ExecuteSQLQuery)
                        {
                            // With same-column-name lookup mapping and a matching source column,
                            // the value is taken as it is, without trimming.
                            if (this.SourceDataTable != null && this.SourceDataTable.Columns.Contains(dataColumn.ColumnName) && this.MetaDataRuleSettings.Lookup.MappingOption == LookupMappingOptions.SameColumnName)
                            {
                                columnValue = dataRow[dataColumn.ColumnName].ToString();
                            }
                            else
                            {
                                // Otherwise the first metadata-type mapping whose destination is
                                // this column decides. Its trimmed source value is used if the
                                // source column exists, else the value is empty. That mapping is
                                // kept so its default can be applied if conversion fails.
                                foreach (MappingColumns mapColumn in this.ColumnMappingSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(mapColumn.type, ImportConstants.MetadataMappingType, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mapColumn.Destination, dataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappedColumn = mapColumn;
                                        if (this.SourceDataTable.Columns.Contains(mapColumn.Source))
                                        {
                                            columnValue = dataRow[mapColumn.Source].ToString().Trim();
                                            break;
                                        }
                                        columnValue = "";
                                        break;
                                    }
                                }
                                // An empty result falls back to a source column that has the
                                // destination's own name. For example, a mapping from Name to
                                // Title whose Name cell is empty reads the Title cell instead.
                                if (string.IsNullOrEmpty(columnValue) && this.SourceDataTable.Columns.Contains(dataColumn.ColumnName))
                                {
                                    columnValue = dataRow[dataColumn.ColumnName.Trim()].ToString();
                                }
                            }
                        }
                        else
                        {
                            // Other requests read the cell by the data column's name. This throws
                            // if dataRow lacks that column, and the per-column catch logs it.
                            columnValue = dataRow[dataColumn.ColumnName].ToString();
                        }

                        string formattedValue = string.Empty;
                        try
                        {
                            // The date adjustment applies only when the destination's display
                            // format is 1, the source has the conversion flag column, the row's
                            // flag reads Yes or True in any case, and the destination is one of
                            // the two named date columns.
                            if (spColInfo.DestinationColumnInfo.DisplayFormat == 1 && this.SourceDataTable != null && this.SourceDataTable.Columns.Contains(ImportConstants.DateConversionFlagColumn))
                            {
                                if (string.Equals(dataRow[ImportConstants.DateConversionFlagColumn].ToString(), ImportConstants.DateConversionFlagYes, StringComparison.InvariantCultureIgnoreCase) ||
                                    string.Equals(dataRow[ImportConstants.DateConversionFlagColumn].ToString(), ImportConstants.DateConversionFlagTrue, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (string.Equals(spColInfo.DestinationColumnName, ImportConstants.DateColumnNextDay, StringComparison.InvariantCultureIgnoreCase) ||
                                        string.Equals(spColInfo.DestinationColumnName, ImportConstants.DateColumnEndOfDay, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        DateTime parsedDate = DateTime.MinValue;
                                        CultureInfo cultureInfo = new CultureInfo(spColInfo.DestinationColumnInfo.LocaleName, false);
                                        // TryParse uses the current culture, and a value it cannot
                                        // parse is left unchanged. The end-of-day column gets the
                                        // parsed day at 23:59 and the next-day column gets
                                        // midnight of the following day. A value at 14:30 on day D
                                        // therefore becomes D 23:59 or D+1 00:00, written in the
                                        // destination locale's date format.
                                        if (DateTime.TryParse(columnValue, out parsedDate))
                                        {
                                            DateTime adjustedDate = DateTime.MinValue;
                                            if (string.Equals(spColInfo.DestinationColumnName, ImportConstants.DateColumnEndOfDay, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                adjustedDate = new DateTime(parsedDate.Year, parsedDate.Month, parsedDate.Day, 23, 59, 0, DateTimeKind.Utc);
                                            }
                                            else
                                            {
                                                adjustedDate = new DateTime(parsedDate.Year, parsedDate.Month, parsedDate.Day, 0, 0, 0, DateTimeKind.Utc).AddDays(1);
                                            }
                                            columnValue = adjustedDate.ToString(cultureInfo.DateTimeFormat);
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.DateConversionProcess, new object[] { ImportConstants.DateConversionMessage, spColInfo.DestinationColumnName, columnValue });
                                        }
                                    }
                                }
                            }
                        }
                        catch (System.Exception dateEx)
                        {
                            // Any failure here, such as an unknown locale name, is logged and the
                            // original value is kept.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory5, ImportConstants.DateConversionProcess, new object[] { ImportConstants.DateConversionMessage, dateEx.Message });
                        }

                        exceptionMessage = ProcessMetadataRules(spMetadataCol, spColInfo, columnValue, out formattedValue);
                        // A failed conversion of a mapped column is retried once with its trimmed
                        // default value. When the default is NoDefaultValue the column is dropped
                        // without reaching UpdateValuesOnMetadata, so it adds nothing to the issue
                        // log.
                        if (!string.IsNullOrEmpty(exceptionMessage) && mappedColumn != null)
                        {
                            if (string.Equals(mappedColumn.DefaultValue, ImportConstants.NoDefaultValue, StringComparison.InvariantCultureIgnoreCase))
                            {
                                continue;
                            }
                            columnValue = mappedColumn.DefaultValue.Trim();
                            exceptionMessage = ProcessMetadataRules(spMetadataCol, spColInfo, columnValue, out formattedValue);
                        }

                        if (!string.IsNullOrEmpty(exceptionMessage))
                        {
                            // User columns that still fail are remapped entry by entry. Each
                            // semicolon-separated name goes through the user template; if the
                            // resolved key is the not-existing or invalid-and-disabled marker, it
                            // then goes through the domain template.
                            if (spColInfo.DestinationColumnType == SPColumnTypes.SPFieldTypeUser || spColInfo.DestinationColumnType == SPColumnTypes.SPFieldTypeUserMulti)
                            {
                                if (!string.IsNullOrEmpty(columnValue))
                                {
                                    string[] strSplitArr = columnValue.Split(';');
                                    string destinationColumnNewValue = string.Empty;
                                    string refLog = string.Empty;
                                    StringBuilder stringBuilder = new StringBuilder();
                                    // Starts at the not-existing marker, so when no user template
                                    // with users loads, the domain mapping is tried for the entry.
                                    string notExistUserAndDomain = ImportConstants.NotExistingUserAndDomain;

                                    foreach (string strSplitVal in strSplitArr)
                                    {
                                        // The template is loaded once per entry and stored in the
                                        // shared userMapping field, which the domain step below
                                        // overwrites.
                                        userMapping = PermissionsMappingSettings.LoadMappingSetting(this.MetaDataRuleSettings.Lookup.UserTemplateName, true, false);
                                        if (userMapping != null && userMapping.PermissionsMapping.UsersList.Count > 0)
                                        {
                                            List<MappingUsers> usersList = userMapping.PermissionsMapping.UsersList;
                                            foreach (MappingUsers mapUsersTSD in usersList)
                                            {
                                                // An entry with no matching user source keeps its
                                                // own text.
                                                destinationColumnNewValue = strSplitVal;
                                                if (string.Equals(mapUsersTSD.Source.Trim(), strSplitVal.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    destinationColumnNewValue = mapUsersTSD.Destination;
                                                    break;
                                                }
                                            }
                                            notExistUserAndDomain = this.ListSettings.RequestManager.GetUserKey(destinationColumnNewValue, UserIDQueryType.UserName, ref refLog);
                                        }
                                        if (notExistUserAndDomain == ImportConstants.NotExistingUserAndDomain || notExistUserAndDomain == ImportConstants.InvalidAndDisabledUserAndDomain)
                                        {
                                            userMapping = PermissionsMappingSettings.LoadMappingSetting(this.MetaDataRuleSettings.Lookup.DomainTemplateName, false, true);
                                            if (userMapping != null && !string.IsNullOrEmpty(columnValue))
                                            {
                                                List<MappingDomains> domainList = userMapping.PermissionsMapping.DomainsList;
                                                MappingFolderHierarchyManagement mapFolderHierarchy = new MappingFolderHierarchyManagement();
                                                // The entry is split into domain and user name. Each
                                                // domain mapping's Source may list several domains
                                                // separated by commas.
                                                string incomingDomainNameBefore = mapFolderHierarchy.GetDomainName(strSplitVal);
                                                string incomingUserNameBefore = mapFolderHierarchy.GetUserName(strSplitVal);
                                                destinationColumnNewValue = strSplitVal;
                                                foreach (MappingDomains domMapping in domainList)
                                                {
                                                    string[] sourceDomainArr = domMapping.Source.Split(',');
                                                    foreach (string souceDomVal in sourceDomainArr)
                                                    {
                                                        if (string.Equals(souceDomVal.Trim(), incomingDomainNameBefore.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            // A destination containing EmlLableLogin puts the
                                                            // user name first, joined by LogInLabel; otherwise
                                                            // the destination domain comes first, joined by
                                                            // DomainUserSeparator. The break leaves only the
                                                            // source loop, so a later domain mapping that also
                                                            // matches replaces the value.
                                                            if (domMapping.Destination.Contains(ImportConstants.EmlLableLogin))
                                                            {
                                                                destinationColumnNewValue = incomingUserNameBefore + ImportConstants.LogInLabel + domMapping.Destination;
                                                            }
                                                            else
                                                            {
                                                                destinationColumnNewValue = domMapping.Destination + ImportConstants.DomainUserSeparator + incomingUserNameBefore;
                                                            }
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Each entry is appended with a semicolon and the trailing
                                        // one is trimmed. Entries a and b mapped to x and y are
                                        // therefore retried as x;y.
                                        stringBuilder.Append(destinationColumnNewValue + ImportConstants.SemColon);
                                    }
                                    exceptionMessage = ProcessMetadataRules(spMetadataCol, spColInfo, stringBuilder.ToString().TrimEnd(';'), out formattedValue);
                                }
                            }
                        }
                        // UpdateValuesOnMetadata receives the value read from the row or its
                        // default, not the remapped user names, together with the last conversion
                        // result.
                        UpdateValuesOnMetadata(spColInfo, columnValue, formattedValue, exceptionMessage, issueLog, ref isErrorOccurred);
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory2, ImportConstants.UpdateMetadataProcess, ex.Message);
                    }
                }

                if (issueLog.Length == 0)
                {
                    return string.Empty;
                }
                return issueLog.ToString();
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportConstants.LogCategory2, ImportConstants.UpdateMetadataProcess, ex.Message);
            }
            finally
            {
                this.ListSettings.SetTimeZoneOffsetUpdated(DateTimeKind.Utc);
            }
            // Reached only when the outer try threw. The caller then sees no issue text, and
            // isErrorOccurred keeps any value set before the failure.
            return string.Empty;
        }

        #endregion //Private Methods 2010 2013
    }
}
