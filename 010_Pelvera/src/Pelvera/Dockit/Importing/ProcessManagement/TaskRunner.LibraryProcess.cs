/*
 * Runs one import pass over a content list and handles each source entry in turn. It first opens
 * the list: an Excel workbook goes through an OpenXmlManager, and any other file gets a read
 * stream and reader, all stored on _taskSettings. On a re-import it also opens an activity file
 * for the earlier run. Each entry then goes through these steps: read its batch row, skip it if a
 * re-import finds it already succeeded, retrieve the source, connect the target, and then update
 * (check-in/check-out) or import, with the UI refreshed along the way. A failure in one entry is
 * logged and the loop moves on, and the finally block closes every reader that was opened.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Model;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.Client;
using Pelvera.Windows.Application.Authentication;
using Pelvera.Windows.Application.Authorization;
using Pelvera.Windows.Application.Clients;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Data.OleDbClient;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Progress;
using Pelvera.Windows.Application.Settings;
using Pelvera.Windows.Application.Usage;
using SP = Microsoft.SharePoint.Client;
using Pelvera.Windows.FileSystem;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Represents a task runner for Dockit Import.
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// To manage activities of import process
        /// </summary>
        private void LibraryProcess()
        {
            #region Variable Declaration
            Stream _fileStream = null;
            #endregion

            try
            {
                #region Initial Settings
                // The extension test ignores case, so ".XLSX" and ".xlsx" both take the
                // OpenXmlManager path. Only one of the two branches runs, which is why the finally
                // block null-checks the manager and the stream/reader separately.
                if (_taskSettings.ContentFileName.EndsWith(Strings.ExcelFileExtension, StringComparison.InvariantCultureIgnoreCase))
                {
                    _openXmlManager = new OpenXmlManager();
                    _openXmlManager.Initialize(_taskSettings.ContentFileName, _taskSettings.ContentSheetName);
                    _openXmlManager.IsPreparation = false;
                    _taskSettings.Manager = _openXmlManager;
                }
                else
                {
                    // FileShare.ReadWrite lets the content file open even while another process
                    // still has it open for writing.
                    _taskSettings.Stream = new FileStream(_taskSettings.ContentFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                    _taskSettings.Reader = new StreamReader(_taskSettings.Stream);
                }
                // Four activity files are possible. Check-in/check-out use the error activity
                // files, other task types use the activity files, and within each pair a
                // validation run and a real run read different settings.
                if (_isTaskReimport)
                {
                    string activityFile = string.Empty;
                    if (_taskType == TaskType.Checkin || _taskType == TaskType.Checkout)
                    {
                        if (_isTaskValidationRun)
                        {
                            activityFile = _taskSettings.ReimportErrorActivityFileName;
                        }
                        else
                        {
                            activityFile = _taskSettings.TaskSettingReimportErrorActivityFile;
                        }
                    }
                    else
                    {
                        if (_isTaskValidationRun)
                        {
                            activityFile = _taskSettings.ReimportActivityFileName;
                        }
                        else
                        {
                            activityFile = _taskSettings.TaskSettingReimportActivityFile;
                        }
                    }

                    _taskSettings.InitializeReimportActivityReader(activityFile, _taskType);
                }
                #endregion

                #region Import Type - MULTIPLE
                // Reset before the loop so each run of this method starts from zero.
                _previousIndex = 0;
                // Entries are numbered from 1 up to _importSourceCount inclusive, and that number
                // is what RetrieveBatchdataRow and the log messages use. With a count of 0 the
                // body never runs.
                for (int imports = 1; imports <= _importSourceCount; imports++)
                {
                    bool isSelected = false;
                    // The entry whose earlier activity a re-import looks up: the entry at this line of the list, unless its type reads it below.
                    int entryId = imports;
                    // Per-entry state is refreshed here so the time stamp and top folder URL of
                    // the previous entry do not carry over.
                    _actionTime = DateTime.Now;
                    _topFolderServerRelativeUrl = string.Empty;
                    DataRow batchDataRow = null;
                    SourceItemDetails sourceItemDetails = null;
                    try
                    {
                        sourceItemDetails = new SourceItemDetails();

                        sourceItemDetails.EntryIndex = imports;

                        sourceItemDetails.IsEntry = true;

                        // A soft cancel ends the loop here only before the first entry, and then
                        // the result is TaskNotStarted. On later entries this check does not stop
                        // the loop.
                        if (IsTaskSoftCancelSignaled && imports == 1)
                        {
                            _exportResult = ExportResult.TaskNotStarted;
                            break;
                        }

                        // When CanProceed is false, the evaluation-expiry flag is recorded from
                        // EvalRestrictor and the whole loop stops, so no later entry is attempted.
                        if (!CanProceed)
                        {
                            _IsEvaluationExpired = !EvalRestrictor.CanAllowFileImport;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, "while reading the content file at line ", imports);
                            break;
                        }

                        #region Source File Manipulation
                        // A failure reading the row is logged and leaves batchDataRow null, so the
                        // null check below skips the entry without ending the loop.
                        try
                        {
                            batchDataRow = RetrieveBatchdataRow(imports);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, "while retrieving batch data information at line ", imports, ex.Message);
                        }
                        #endregion Source File Manipulation

                        #region Import Process
                        if (batchDataRow != null)
                        {
                            #region Analyze continuation and manage skipping entry.
                            if (_isTaskReimport)
                            {
                                // Only these four task types skip entries on a re-import. Other
                                // types process every row again.
                                if (_taskType == TaskType.Incremental || _taskType == TaskType.ConvertToPdf || _taskType == TaskType.ListDataToPdf || _taskType == TaskType.ListDataToImages)
                                {
                                    try
                                    {
                                        if (_taskType == TaskType.Incremental || _taskType == TaskType.ListDataToPdf)
                                        {
                                            // An entry is re-run when its processed column is
                                            // empty or parses as true. Any other text makes
                                            // Boolean.Parse throw. The catch below then logs it,
                                            // and the entry goes on to processing because the
                                            // continue is never reached.
                                            if (string.IsNullOrEmpty(batchDataRow[Constants.ColumnIsEntryProcessed].ToString()) || Boolean.Parse(batchDataRow[ Constants.ColumnIsEntryProcessed].ToString()))
                                            {
                                                isSelected = true;
                                            }

                                            // If the activity row ID does not parse, int.TryParse
                                            // sets entryId to 0 rather than keeping the line
                                            // number. For example, an empty cell gives 0.
                                            int.TryParse(batchDataRow[ Constants.ColumnActivityRowID].ToString(),out entryId);
                                        }
                                        else if(_taskType == TaskType.ConvertToPdf || _taskType == TaskType.ListDataToImages)
                                        {
                                            // The re-import collection is read by position, so
                                            // entry 1 maps to element 0. Its key replaces both
                                            // entryId and EntryIndex, so later steps see the
                                            // earlier run's entry number.
                                            var reimportDetails = _taskSettings.ReimportCollection.ElementAt(imports-1);

                                            entryId = reimportDetails.Key;

                                            // An unparsable first value leaves isSelected false,
                                            // so that entry is skipped.
                                            bool.TryParse(reimportDetails.Value[0], out isSelected);

                                            sourceItemDetails.EntryIndex = entryId;
                                        }

                                        // A skipped entry still refreshes the UI before the loop
                                        // moves on to the next entry.
                                        if (!isSelected)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, "while retrieving batch data information at line " + imports + " avoiding the successful entries while importing due to reimport operation.");

                                            if (_isTaskValidationRun)
                                            {
                                                UpdateRunnerUI(LocalizedStrings.ImportValidation, 0, UIUpdateState.Migration);
                                            }
                                            else
                                            {
                                                UpdateRunnerUI(LocalizedStrings.ImportWork, 0, UIUpdateState.Migration);
                                            }
                                            continue;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, "while retrieving reimport data information at line ", imports, ex.Message);
                                    }
                                }
                            }
                            #endregion

                            // Because of the short-circuit, the target connection is only
                            // attempted once source retrieval has succeeded. Both calls take
                            // sourceItemDetails by ref and can replace it.
                            if (SourceRetrievalProcess(batchDataRow, ref sourceItemDetails) && TargetConnectProcess(ref sourceItemDetails))
                            {
                                // Soft cancel is checked again after connecting, with the same
                                // first-entry-only rule as above.
                                if (IsTaskSoftCancelSignaled && imports == 1)
                                {
                                    _exportResult = ExportResult.TaskNotStarted;
                                    break;
                                }

                                if (_taskType == TaskType.Checkin || _taskType == TaskType.Checkout)
                                {
                                    if (_isTaskReimport)
                                    {
                                        // On a re-import, the earlier run's activity rows are
                                        // looked up by entryId before UpdateProcess runs.
                                        _entryAcitivityRows = _taskSettings.GetReimportActivityDetails(entryId);
                                    }

                                    UpdateProcess(sourceItemDetails);
                                }
                                else
                                {
                                    if (_isTaskReimport)
                                    {
                                        _entryAcitivityRows = _taskSettings.GetReimportActivityDetails(entryId);
                                    }

                                    if (_isTaskValidationRun)
                                    {
                                        UpdateRunnerUI(LocalizedStrings.ImportValidation, 0, UIUpdateState.Migration);
                                    }
                                    else
                                    {
                                        UpdateRunnerUI(LocalizedStrings.ImportWork, 0, UIUpdateState.Migration);
                                    }
                                    
                                    // ImportProcess runs with the activity rows loaded just above,
                                    // and ClearFilePropertyContainers follows before the next
                                    // entry.
                                    ImportProcess(sourceItemDetails, true,false);

                                    ClearFilePropertyContainers();

                                    // For image and PDF-to-Office imports in a real run, the
                                    // site-admin check repeats after every entry until
                                    // IsAdminAlreadyAvailable is true. When IsSiteAdmin returns
                                    // true, the admin name it returns is passed on to
                                    // SetSiteAdminAccessPermission.
                                    if (_taskType == TaskType.ImageImport || _taskType == TaskType.Pdf2OfficeImport)
                                    {
                                        if (!_isTaskValidationRun && !IsAdminAlreadyAvailable)
                                        {
                                            string strAdmin = string.Empty;

                                            if (IsSiteAdmin(_web.Title, _destinationRequestManager, out strAdmin))
                                            {
                                                UpdateRunnerUI(LocalizedStrings.PostProcess, 0, UIUpdateState.Migration);

                                                SetSiteAdminAccessPermission(_web.Title, false, _destinationRequestManager, strAdmin);
                                            }
                                        }
                                    }
                                }

                                // For image imports, the creation-date column holds a key into
                                // _OneDrive once the trailing characters found in
                                // Strings.PercentageString are trimmed. Each processed entry
                                // lowers that key's count by one.
                                if (_taskType == TaskType.ImageImport && !DBNull.Value.Equals(batchDataRow[Constants.ColumnCreationDate]))
                                {
                                    string name = batchDataRow[Constants.ColumnCreationDate].ToString().TrimEnd(Strings.PercentageString.ToCharArray());

                                    int value = 0;

                                    if (_OneDrive.TryGetValue(name, out value))
                                    {
                                        _OneDrive[name] = _OneDrive[name] - 1;
                                    }

                                    // _processedUsers counts the keys whose count has reached 0 or
                                    // -1. For example, a key that starts at 2 is counted after its
                                    // second entry.
                                    _processedUsers = _OneDrive.Where(sites => sites.Value.Equals(0) || sites.Value.Equals(-1)).Select(sites => sites).Count();
                                }
                                 
                                // Check-in/check-out report the entry number with the Updating
                                // state. Other types report 0 with the Migration state.
                                if (_taskSettings.TaskType == TaskType.Checkin || _taskType == TaskType.Checkout)
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        UpdateRunnerUI(LocalizedStrings.ImportValidation, imports, UIUpdateState.Updating);
                                    }
                                    else
                                    {
                                        UpdateRunnerUI(LocalizedStrings.CheckinWork, imports, UIUpdateState.Updating);
                                    }
                                }
                                else
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        UpdateRunnerUI(LocalizedStrings.ImportValidation, 0, UIUpdateState.Migration);
                                    }
                                    else
                                    {
                                        UpdateRunnerUI(LocalizedStrings.ImportWork, 0, UIUpdateState.Migration);
                                    }
                                }
                            }
                            else if (IsTaskSoftCancelSignaled && imports == 1)
                            {
                                _exportResult = ExportResult.TaskNotStarted;
                                break;
                            }
                        }
                        #endregion
                    }
                    catch (Exception ex)
                    {
                        // Any exception within one entry is logged here, and the loop continues
                        // with the next entry number.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, "while processing the entries -- ", ex.Message);
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Errors outside the per-entry handling, such as opening the content or activity
                // file, end the method here. The finally block still runs.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.AssemblyTitle, Strings.GeneralExceptionalError, ex.Message);
                return;
            }
            finally
            {
                #region Close the File Stream
                // These closes run whether the loop finished, broke early or threw. The null
                // checks cover whichever of the manager or stream/reader was never created.
                if (_fileStream != null) _fileStream.Dispose();

                if (_openXmlManager != null) _openXmlManager.Close();

                if (_taskSettings.Reader != null) _taskSettings.Reader.Close();

                if (_taskSettings.Stream != null) _taskSettings.Stream.Close();

                // The re-import activity reader is closed on every run, including runs that were
                // not re-imports.
                _taskSettings.CloseReimportActivityReader();
                #endregion
            }
        }
    }
}
