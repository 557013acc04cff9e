// Members of the list updater engine (ProcessManagement/TaskRunnerCore*) that its partials call and no file of the first
// commit holds (missing from it): the run's result set (ExportProcessResult, one task row and one row a destination list)
// and the library settings (LibrarySettings), kept from the engine's counters and saved beside the activity log, where the
// results window (022's UpdateTaskActivityViewer) reads them under FileNames.ListItemProcessCountFile/ListSettingsFile;
// the choices the run's rows brought to a choice column (.FolderMetadataValues adds them to the list cache), written back to the column;
// the account the run connects with; the request parity its connections are opened with (.UpdateProcess).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Net;
using Pelvera.DocKIT.AllList.Updating.Schema;
using Pelvera.Windows.Application.Logging;
using Csom = Microsoft.SharePoint.Client;
using FileNames = Pelvera.DocKIT.AllList.Updating.MigrationSettings.Constants.FileNames;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>A new, empty result set for the run (the constructor, before PrepareUpdateProcess tracks into it).</summary>
        private void InitializeListItemProcessCountSet()
        {
            _exportProcessResult = new ExportProcessResult();
            _taskProcessDetailTable = _exportProcessResult.TaskProcessDetails;
            _listItemProcessCountTable = _exportProcessResult.ListProcessStatistics;
            _listItemProcessCountRow = null;
        }

        /// <summary>The run's one task row, made on first use.</summary>
        private ExportProcessResult.TaskProcessDetailsRow TaskProcessDetailsRow()
        {
            if (_taskProcessDetailTable.Rows.Count == 0)
            {
                _taskProcessDetailTable.AddTaskProcessDetailsRow(_taskProcessDetailTable.NewTaskProcessDetailsRow());
            }
            return (ExportProcessResult.TaskProcessDetailsRow)_taskProcessDetailTable.Rows[0];
        }

        /// <summary>
        /// Writes the engine's counters into the result set: the task row (errors, metadata file state) and the row of the
        /// current destination list (a new row when the list changed; the counters restart per list, ClearTrackEntries),
        /// then saves the set beside the activity log.
        /// </summary>
        private void TrackListItemProcessCount()
        {
            try
            {
                ExportProcessResult.TaskProcessDetailsRow details = TaskProcessDetailsRow();
                details.TotalTaskErrorCount = _overallErrors;
                details.DoesContainExtractionError = _doesContainMetadataExtractionError;
                details.DoesMetadataFileExist = _doesMetadataFileExists;

                if (_destinationList != null)
                {
                    string libraryName = LibraryName(_destinationList);
                    if (_listItemProcessCountRow == null || _listItemProcessCountRow.RowState == DataRowState.Detached
                        || !string.Equals(_listItemProcessCountRow.LibraryName, libraryName, StringComparison.OrdinalIgnoreCase))
                    {
                        _listItemProcessCountRow = _listItemProcessCountTable.NewListProcessStatisticsRow();
                        _listItemProcessCountRow.LibraryName = libraryName;
                        _listItemProcessCountTable.AddListProcessStatisticsRow(_listItemProcessCountRow);
                    }
                    _listItemProcessCountRow.TotalFolders = _totalFolders;
                    _listItemProcessCountRow.FoldersCreated = _foldersCreated;
                    _listItemProcessCountRow.FoldersDeleted = _folderDeleted;
                    _listItemProcessCountRow.TotalFiles = _totalFiles;
                    _listItemProcessCountRow.FilesCreated = _itemsCreated;
                    _listItemProcessCountRow.FilesDeleted = _itemsDeleted;
                    _listItemProcessCountRow.FilesExported = _filesUpdated + _filesOverwritten;
                    _listItemProcessCountRow.FilesIgnored = _filesIgnored;
                    _listItemProcessCountRow.TotalFileVersions = _totalFileVersions;
                    _listItemProcessCountRow.FileVersionsExported = _fileVersionsCreated;
                    _listItemProcessCountRow.TotalErrors = _totalErrors;
                    _listItemProcessCountRow.TotalSize = _totalSize;
                    _listItemProcessCountRow.ExportedSize = _exportedSize;
                }
                _exportProcessResult.AcceptChanges();

                if (!string.IsNullOrEmpty(_activityLogPath))
                {
                    _exportProcessResult.WriteXml(_activityLogPath + FileNames.ListItemProcessCountFile, XmlWriteMode.IgnoreSchema);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(TrackListItemProcessCount), ex.Message);
            }
        }

        /// <summary>Records the account the run connects to the destination with in the task row (RunTask, after the
        /// credentials of a scheduled run are loaded).</summary>
        private void TrackConnectionUserDetails()
        {
            NetworkCredential credential = _destinationCredentials as NetworkCredential;
            if (credential != null && !string.IsNullOrEmpty(credential.UserName))
            {
                TaskProcessDetailsRow().SourceDomainUserName = string.IsNullOrEmpty(credential.Domain)
                    ? credential.UserName : credential.Domain + "\\" + credential.UserName;
                _exportProcessResult.AcceptChanges();
            }
        }

        /// <summary>The name a destination list is kept under in both sets (the results window matches them by it).</summary>
        private string LibraryName(Pelvera.SharePoint.Remoting.List list)
        {
            return string.IsNullOrEmpty(list.Title) ? (_destinationPath ?? string.Empty) : list.Title;
        }

        /// <summary>
        /// Adds the destination list to the library settings once: its row, its pair (the run's metadata/batch file to the
        /// list, in run order), the content types the run used on it and the columns it updates (the list cache's).
        /// </summary>
        private void UpdateExportLibrarySettings(SharePointList list)
        {
            if (list == null)
            {
                return;
            }
            try
            {
                string libraryName = LibraryName(list);
                if (_libraryTable.Rows.Find(libraryName) == null)
                {
                    _libraryTable.Rows.Add(libraryName, _destinationPath);
                    _libraryPairTable.Rows.Add(_libraryPairTable.Rows.Count,
                        _taskSettings != null ? _taskSettings.Lookup.MetadataFile : string.Empty, libraryName);
                }
                if (_listCache != null)
                {
                    if (_listCache.UsedContentTypes != null)
                    {
                        foreach (string contentTypeName in _listCache.UsedContentTypes.Keys)
                        {
                            if (_contentTypeTable.Select(RowFilter(libraryName, contentTypeName)).Length == 0)
                            {
                                _contentTypeTable.Rows.Add(libraryName, contentTypeName);
                            }
                        }
                    }
                    if (_listCache.AllFields != null)
                    {
                        foreach (Pelvera.SharePoint.Remoting.Field field in _listCache.AllFields.Values)
                        {
                            if (_libraryColumnTable.Select(RowFilter(libraryName, field.DisplayName)).Length == 0)
                            {
                                _libraryColumnTable.Rows.Add(libraryName, field.DisplayName, field.TypeAsString);
                            }
                        }
                    }
                }
                _librarySettingsSet.AcceptChanges();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateExportLibrarySettings), ex.Message);
            }
        }

        private static string RowFilter(string libraryName, string name)
        {
            return "Library = '" + libraryName.Replace("'", "''") + "' AND Name = '" + (name ?? string.Empty).Replace("'", "''") + "'";
        }

        /// <summary>Saves the library settings beside the activity log.</summary>
        private void SerializeLibrarySettings()
        {
            try
            {
                if (!string.IsNullOrEmpty(_activityLogPath))
                {
                    _librarySettingsSet.WriteXml(_activityLogPath + FileNames.ListSettingsFile, XmlWriteMode.IgnoreSchema);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(SerializeLibrarySettings), ex.Message);
            }
        }

        /// <summary>
        /// Writes the choices that the run's values added to the list cache's choice columns (.FolderMetadataValues) back to the columns of
        /// the destination list, so the values written are valid choices. Through the client library, on the destination
        /// connection; a failure is logged per column and does not stop the run.
        /// </summary>
        private void UpdateChoicesFields(ListDetailsCache listCache, ICredentials credentials)
        {
            if (listCache == null || listCache.ChoiceFields == null || listCache.DestinationList == null || _destinationRequestManager == null)
            {
                return;
            }
            Pelvera.SharePoint.Remoting.List list = listCache.DestinationList;
            foreach (KeyValuePair<Pelvera.SharePoint.Remoting.Field, StringCollection> choiceField in listCache.ChoiceFields)
            {
                Pelvera.SharePoint.Remoting.Field field = choiceField.Key;
                try
                {
                    HashSet<string> present = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    foreach (string choice in field.Choices)
                    {
                        present.Add(choice);
                    }
                    bool added = false;
                    foreach (string choice in choiceField.Value)
                    {
                        if (!string.IsNullOrWhiteSpace(choice) && present.Add(choice))
                        {
                            field.Choices.Add(choice);
                            added = true;
                        }
                    }
                    if (!added)
                    {
                        continue;
                    }
                    using (Csom.ClientContext context = _destinationRequestManager.CreateClientContext(list.SiteUrl))
                    {
                        if (context.Credentials == null && credentials != null)
                        {
                            context.Credentials = credentials;
                        }
                        Csom.Field listField = context.Web.Lists.GetByTitle(list.Title).Fields.GetByInternalNameOrTitle(field.InternalName);
                        Csom.FieldMultiChoice choiceColumn = context.CastTo<Csom.FieldMultiChoice>(listField);
                        string[] choices = new string[field.Choices.Count];
                        field.Choices.CopyTo(choices, 0);
                        choiceColumn.Choices = choices;
                        choiceColumn.Update();
                        context.ExecuteQuery();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateChoicesFields), field.InternalName, ex.Message);
                }
            }
        }

        // The request parity the run's connections are opened with, as the list pages make it (022's
        // SharePointLibraryLists.RequestParityProvider, which 023 cannot reference): the same values in the same order.
        private const string REQUEST_PARITY = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest";
        private const string PARITY_PASSPHRASE = "<passphrase>";
        private const string PARITY_SALTVALUE = "<salt>";
        private const int PARITY_ITERATIONS = 367;
        private const string PARITY_INITVECTOR = "<init-vector>";
        private const short PARITY_KEYSIZE = 256;

        private static string GetRequestParity()
        {
            return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(PARITY_PASSPHRASE, PARITY_SALTVALUE, PARITY_INITVECTOR, PARITY_ITERATIONS, REQUEST_PARITY, PARITY_KEYSIZE);
        }
    }
}
