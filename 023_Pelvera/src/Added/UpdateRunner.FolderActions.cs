using System;
using System.Data;
using System.IO;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>
    /// The folder tasks of UpdateRunner (missing from the first commit; 021 declares the action types, 022's
    /// DocKitTaskNavigation/UpdateTaskNavigator pages them): each file of the task's source folder is copied into the
    /// library through the document-import route (UpdateRunner.3), with the columns of the lookup file's row whose
    /// reference column names the file. CopyAndMove removes the source file once it is in the library; Synchronize and
    /// CopyAndUpdate update the library's file where it exists. Each file's outcome goes to the run's activity log.
    /// </summary>
    public partial class UpdateRunner
    {
        private bool IsFolderAction
        {
            get
            {
                return _taskSettings.ActionType == BaseActionType.CopyAndMoveFolderFilesToDocLibrary
                    || _taskSettings.ActionType == BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                    || _taskSettings.ActionType == BaseActionType.SynchronizeFolderFilesToDocLibrary;
            }
        }

        /// <summary>
        /// The runner's action for the choice of 022's update options page (AllListUpdatingWizard/UpdateOptionsView
        /// saves None for a new item, AddVersion, Replace or Overwrite, NotAvailable for an action column);
        /// CopyAndUpdate has no such page and updates or creates.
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
        /// Copies the files directly in the source folder (as ImportManager.UpLoadFilesToLibraryOrFolder takes a
        /// folder's files), each as a row of the lookup file keyed by its name; a file that no row names is copied
        /// without metadata. The loop stops as the row loop does (cancel, evaluation limit, stop).
        /// </summary>
        private void UpdateFolderFiles()
        {
            _selectedAction = FolderFileAction();
            _selAction = _selectedAction.ToString();
            DataTable lookupRows = null;
            for (int i = 0; i < _rowCount; i++)
            {
                _taskSettings.Lookup.ReadPage(i, 1, false);
                if (_taskSettings.Lookup.Table == null || _taskSettings.Lookup.Table.Rows.Count == 0)
                    continue;
                if (lookupRows == null)
                    lookupRows = _taskSettings.Lookup.Table.Clone();
                lookupRows.ImportRow(_taskSettings.Lookup.Table.Rows[0]);
            }
            if (lookupRows == null)
                lookupRows = new DataTable();
            if (!lookupRows.Columns.Contains(FileOrFolderPath))
                lookupRows.Columns.Add(FileOrFolderPath, typeof(string));

            string sourceFolder = _taskSettings.GetSourcePath();
            if (string.IsNullOrEmpty(sourceFolder) || !Directory.Exists(sourceFolder))
            {
                updateResult = UpdateResult.CouldntContinue;
                resultStatus = -702;
                recentLookupSourcePath = sourceFolder;
                lookupErrorMessage = MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.RequiredFileFolderList;
                lookupIncompleteStatus = MigrationSettings.LocalizedResStrings.Current.ProcessingStatusDescription.NotFound;
                UpdateBatchSettingsEvent();
                return;
            }

            string[] files = Directory.GetFiles(sourceFolder);
            for (int i = 0; i < files.Length; i++)
            {
                if (cancellationOccurred)
                {
                    updateResult = UpdateResult.InCompleteByCancellation;
                    break;
                }
                if (!EvalRestrictor.CanAllowFileImport)
                {
                    updateResult = UpdateResult.InCompleteByEvalLimit;
                    break;
                }
                if (!_canContinue)
                {
                    updateResult = UpdateResult.CouldntContinue;
                    break;
                }

                _currentRow = FindLookupRow(lookupRows, Path.GetFileName(files[i]));
                _currentRow[FileOrFolderPath] = files[i];
                ReadItemLevelValues(_currentRow);
                prBarValue = (i * 100) / files.Length;
                resultStatus = 0;

                RemoteObjectType oType = RemoteObjectType.None;
                object parent = GetParentObject(_destinationList.GetServerRelativeUrl(), _currentRow, ref oType);
                if (parent != null)
                {
                    UpdateMetadataFromRow(parent, oType);
                }
                if (resultStatus > 0 && _taskSettings.ActionType == BaseActionType.CopyAndMoveFolderFilesToDocLibrary)
                {
                    try
                    {
                        System.IO.File.Delete(files[i]);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationSettings.Constants.FileNames.FromClientIDBatchUpdatingErrorLog, MigrationSettings.LocalizedResStrings.Current.ProcessingResStrings.UpdatingFile, new object[] { ex.Message, files[i] });
                    }
                }
            }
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
    }
}
