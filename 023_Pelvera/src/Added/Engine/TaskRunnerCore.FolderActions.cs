// The list updater engine's file routes (missing from the first commit; written): the chain's folder tasks (021 declares
// the action types CopyAndMove, CopyAndUpdate and Synchronize folder files, 022's DocKitTaskNavigation/UpdateTaskNavigator
// pages them) and the document import whose lookup rows name files on disk (ImportManager.UploadSingleFile's copy; the
// engine's row route of TaskRunnerCore.UpdateProcess updates items only). Each file is copied into the task's library with the
// columns of its lookup row; its outcome goes to the run's activity log (TrackUpdateProcess) as the row route's do.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Pelvera.DocKIT.AllList;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>The lookup file's column that holds the disk path of the row's file (ImportManager FileOrFolderPath).</summary>
        public const string FileOrFolderPath = nameof(FileOrFolderPath);

        private bool IsFolderAction
        {
            get
            {
                return _taskSettings.ActionType == BaseActionType.CopyAndMoveFolderFilesToDocLibrary
                    || _taskSettings.ActionType == BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                    || _taskSettings.ActionType == BaseActionType.SynchronizeFolderFilesToDocLibrary;
            }
        }

        /// <summary>A document import: the lookup file is the batch file and its rows name the files to copy.</summary>
        private bool IsDocumentImport
        {
            get
            {
                if (_taskType != Localization.ImportDocuments || !_taskSettings.IsBatchFileUsedAsLookupFile)
                    return false;
                try
                {
                    long rowCount;
                    _taskSettings.Lookup.ReadData(_taskSettings.BatchOptions.BatchFileName, _taskSettings.BatchOptions.BatchSheetName, out rowCount);
                    return _taskSettings.Lookup.Table.Columns.Contains(FileOrFolderPath);
                }
                catch (Exception)
                {
                    // A lookup file that can't be read is left to the row route, which logs it.
                    return false;
                }
            }
        }

        /// <summary>
        /// The action for the choice of 022's update options page (AllListUpdatingWizard/UpdateOptionsView saves None for
        /// a new item, AddVersion, Replace or Overwrite, NotAvailable for an action column); CopyAndUpdate has no such page
        /// and updates or creates.
        /// </summary>
        private ItemActionOptions FolderFileAction()
        {
            if (_taskSettings.ActionType == BaseActionType.CopyAndUpdateFolderFilesToDocLibrary)
                return ItemActionOptions.UpdateOrCreate;
            switch (_taskSettings.Metadata.ItemAction)
            {
                case ItemActionOptions.None:
                    return _taskSettings.ActionType == BaseActionType.SynchronizeFolderFilesToDocLibrary ? ItemActionOptions.UpdateOrCreate : ItemActionOptions.CreateNew;
                // The page's "with version" choices (AddVersion, Overwrite) keep the item's history; Replace
                // ("without version history") deletes the item first.
                case ItemActionOptions.AddVersion:
                case ItemActionOptions.Overwrite:
                    return ItemActionOptions.OverwriteVersion;
                case ItemActionOptions.Replace:
                    return ItemActionOptions.OverwriteItem;
                case ItemActionOptions.NotAvailable:
                    return ItemActionOptions.UpdateOrCreate;
                default:
                    return _taskSettings.Metadata.ItemAction;
            }
        }

        /// <summary>
        /// Copies the files into the task's library, each with its lookup row: for a folder task the files directly in
        /// the source folder (as ImportManager.UpLoadFilesToLibraryOrFolder takes a folder's files), keyed by name in the
        /// reference column (a file that no row names is copied without metadata); for a document import the file each
        /// row names. The loop stops as the row route's does (CanProceed); CopyAndMove removes a copied source file.
        /// </summary>
        private void UpdateFolderFiles()
        {
            PrepareUpdateProcess();
            _action = IsFolderAction ? FolderFileAction() : _taskSettings.Metadata.ItemAction;
            DataTable lookupRows = ReadLookupRows();
            List<KeyValuePair<string, DataRow>> files = new List<KeyValuePair<string, DataRow>>();
            if (IsFolderAction)
            {
                string sourceFolder = _taskSettings.GetSourcePath();
                if (string.IsNullOrEmpty(sourceFolder) || !Directory.Exists(sourceFolder))
                {
                    _updateResult = UpdateResult.CouldntContinue;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.DestinationPathNotFound, sourceFolder);
                    return;
                }
                foreach (string file in Directory.GetFiles(sourceFolder))
                {
                    files.Add(new KeyValuePair<string, DataRow>(file, FindLookupRow(lookupRows, Path.GetFileName(file))));
                }
            }
            else
            {
                foreach (DataRow row in lookupRows.Rows)
                {
                    files.Add(new KeyValuePair<string, DataRow>(Convert.ToString(row[FileOrFolderPath]).Trim(), row));
                }
            }

            _destinationPath = _taskSettings.DestinationSite.URL.TrimEnd('/') + "/" + _taskSettings.DestinationSite.TargetLibraryUrl.Trim().Trim('/');
            _actionSource = _taskSettings.Lookup.MetadataFile;
            Csom.ClientContext context;
            Csom.Folder rootFolder;
            try
            {
                // The run's one connection to the task's list, made as TaskRunnerCore.UpdateProcess makes it for a list (032's
                // request-parity check lets it through), unless the run holds one already.
                if (_destinationRequestManager == null)
                {
                    _destinationRequestManager = new RequestManager(_destinationCredentials, GetRequestParity(), _authentication, _taskSettings.DestinationSite.Provider, null, false);
                    _destinationRequestManager.SetCookieContainer(_cookieContainer);
                }
                context = _destinationRequestManager.CreateClientContext(_taskSettings.DestinationSite.URL);
                Csom.List list = context.Web.GetList(_destinationPath);
                rootFolder = list.RootFolder;
                context.Load(rootFolder);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                _actionTime = DateTime.Now;
                _actionDestination = _destinationPath;
                _actionResult = -700;
                _actionRemarks = ex.Message;
                _actionStatus = Localization.Destination_Library_Not_Found;
                _fileErrors++;
                TrackUpdateProcess();
                _updateResult = UpdateResult.CouldntContinue;
                return;
            }

            _updateResult = UpdateResult.Complete;
            for (int i = 0; i < files.Count; i++)
            {
                if (!CanProceed)
                {
                    _updateResult = !CanContinueUpdate ? UpdateResult.CouldntContinue : IsTaskCancelled ? UpdateResult.InCompleteByCancellation : UpdateResult.InCompleteByEvalLimit;
                    break;
                }
                _percentageCompleted = (i * 100) / files.Count;
                if (UpdateFolderFile(context, rootFolder, files[i].Key, files[i].Value) && _taskSettings.ActionType == BaseActionType.CopyAndMoveFolderFilesToDocLibrary)
                {
                    try
                    {
                        File.Delete(files[i].Key);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, ex.Message, files[i].Key);
                    }
                }
                _updateResult = UpdateResult.Complete;
            }
            // As EndUpdateProcess: a run that reached the end with errors is Incomplete.
            if (_updateResult == UpdateResult.Complete && _overallErrors > 0)
            {
                _updateResult = UpdateResult.Incomplete;
            }
            TrackListItemProcessCount();
        }

        /// <summary>
        /// Copies one file into the library's root folder (ImportManager.UploadSingleFile: the size counts towards the
        /// product's usage once it is in) and writes the row's columns to its item; tracks the outcome. True when done.
        /// </summary>
        private bool UpdateFolderFile(Csom.ClientContext context, Csom.Folder rootFolder, string filePath, DataRow row)
        {
            string error = string.Empty;
            FileInfo fileInfo = new FileInfo(filePath);
            _actionTime = DateTime.Now;
            _actionName = AppResource.AN_UpdateMetadata;
            _actionDestination = rootFolder.ServerRelativeUrl + "/" + fileInfo.Name;
            _actionBaseUrl = _destinationPath;
            _actionReferenceValue = fileInfo.Name;
            _actionResult = 0;
            _actionRemarks = string.Empty;
            _actionStatus = string.Empty;
            UpdateImportProcessUI();
            try
            {
                if (!fileInfo.Exists)
                {
                    error = StringFormat.Quotes(fileInfo.FullName);
                }
                else
                {
                    Csom.ListItem clientItem;
                    using (FileStream fs = File.Open(fileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    {
                        Csom.File file = rootFolder.Files.Add(new Csom.FileCreationInformation { Url = fileInfo.Name, ContentStream = fs, Overwrite = _action != ItemActionOptions.CreateNew });
                        clientItem = file.ListItemAllFields;
                        context.Load(clientItem);
                        context.ExecuteQuery();
                    }
                    ProductStatisticsManager.CreateInstance();
                    ProductStatisticsManager.IncrementFileCount(_taskName, _taskType, fileInfo.Length, 1, _taskSettings.CreatedOn);
                    ProductStatisticsManager.Save();

                    ListManagement.ListItem item = new ListManagement.ListItem(clientItem);
                    foreach (DataColumn column in row.Table.Columns)
                    {
                        if (!IsRunnerColumn(column.ColumnName))
                            item.SetValue(column.ColumnName, row.IsNull(column) ? string.Empty : row[column].ToString());
                    }
                    item.Update(ref error);
                }
            }
            catch (Exception ex)
            {
                error = ex.Message;
            }

            bool done = string.IsNullOrEmpty(error);
            if (done)
            {
                _actionResult = 1;
                _actionStatus = AppResource.RS_ItemCreated;
                _itemsCreated++;
                _totalFiles++;
            }
            else
            {
                _actionResult = -800;
                _actionStatus = AppResource.RS_ItemReplicationError;
                _actionRemarks = error;
                _fileErrors++;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, error, fileInfo.FullName);
            }
            TrackUpdateProcess();
            return done;
        }

        /// <summary>All rows of the lookup file (read a page of one row at a time, as the row route reads them).</summary>
        private DataTable ReadLookupRows()
        {
            long rowCount;
            DataTable lookupRows = null;
            _taskSettings.Lookup.ReadData(_taskSettings.BatchOptions.BatchFileName, _taskSettings.BatchOptions.BatchSheetName, out rowCount);
            for (int i = 0; i < rowCount; i++)
            {
                _taskSettings.Lookup.ReadPage(i, 1, false);
                if (_taskSettings.Lookup.Table == null || _taskSettings.Lookup.Table.Rows.Count == 0)
                    continue;
                if (lookupRows == null)
                    lookupRows = _taskSettings.Lookup.Table.Clone();
                lookupRows.ImportRow(_taskSettings.Lookup.Table.Rows[0]);
            }
            return lookupRows ?? new DataTable();
        }

        /// <summary>The lookup row whose reference column holds the file name (any case); else a new empty row.</summary>
        private DataRow FindLookupRow(DataTable lookupRows, string fileName)
        {
            string referenceColumn = _taskSettings.Metadata.ReferenceColumn;
            if (!string.IsNullOrEmpty(referenceColumn) && lookupRows.Columns.Contains(referenceColumn))
            {
                foreach (DataRow row in lookupRows.Rows)
                {
                    if (string.Equals(Convert.ToString(row[referenceColumn]).Trim(), fileName, StringComparison.OrdinalIgnoreCase))
                        return row;
                }
            }
            DataRow newRow = lookupRows.NewRow();
            lookupRows.Rows.Add(newRow);
            return newRow;
        }

        /// <summary>
        /// Columns of the lookup file that hold no field value (ListDetailsCache.AssociateDestinationListColumns: the
        /// action and attachment columns go to the runner): the file's path, the row key CSV_ID and New_Folder.
        /// </summary>
        private bool IsRunnerColumn(string columnName)
        {
            return string.Equals(columnName, FileOrFolderPath, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, Pelvera.DocKIT.AllList.Updating.Model.Consts.CSV_ID, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, Localization.New_Folder, StringComparison.OrdinalIgnoreCase)
                || string.Equals(columnName, _taskSettings.Metadata.ActionColumn, StringComparison.InvariantCultureIgnoreCase)
                || string.Equals(columnName, _taskSettings.Metadata.AttachmentColumn, StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
