/*
 * Imports a local file into a SharePoint document library and supplies the helper operations used
 * around that import: rename, check-out, check-in, undo check-out, delete, comment placeholder
 * expansion, owner lookup and user-name reformatting. Most helpers catch their own exceptions and
 * report failure through return values. Some return an error string that is empty on success.
 * Others return a bool and set a ref message only when they fail. So callers test results rather
 * than catching exceptions. The helpers share instance state: _taskName, _userName and _actionTime
 * for comment text, _x64updater for metadata and fallback check-in, _mappingSettings,
 * _propertyBag, and the buffering settings read by the import. OverwriteCheckIn falls back to
 * OverwriteCheckInFailSafe, and GetFormattedValue splits a name into parts that GetTargetName
 * reassembles.
 */
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    
    using Pelvera.DMS;
    using Pelvera.DMS.Server;
    using Pelvera.DMS.Controls;
    using Pelvera.Dockit.Importing.Model.Enum;
    using static Pelvera.Dockit.Importing.Model.FileOptions;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.Application;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Messages;
    using Pelvera.Windows.Application.Text;
    using Pelvera.XPlica.Exporting.Localization;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.XPlica.Exporting.SOM;
    using Pelvera.XPlica.Exporting.XPlicaListManagement12;
    using File = Pelvera.SharePoint.Lists.RemoteFile;


    /// <summary>
    /// Import file process runner manager
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, Pelvera.DocKIT.ITaskRunner, ICheckSumUpdater
    {
        #region Import file/folder as drop off library

        
        /// <summary>
        /// Imports one local file into a document library and always ends by passing the activity
        /// record to TrackProcess, whether the import succeeded, failed or threw. The upload path
        /// depends on the SharePoint version family reported by the target site's request manager.
        /// Returns whether the file was imported.
        /// </summary>
        private bool DropOffLibraryFileImportProcess(string sourceFilePath, File targetFile)
         {
             // Stays false unless an import call reports success, so every failure path returns
             // false without setting it again.
             bool _importResult = false;
             string _errorMessage = string.Empty;
             string _importErrorMessage = string.Empty;
             string _infoMessage = string.Empty;
             string _sourcePath = sourceFilePath;
             File _targetFile =targetFile;
             // Stays Unknown only if the lookup below throws, and the outer catch then records the
             // failure before any branch runs.
             SPVersionFamily _spversionfamily = SPVersionFamily.Unknown;
             
             // Collects the outcome for TrackProcess. Result codes written below are 1 for
             // success, -1 for a reported or caught failure, -70 for an exception in the 2007/2010
             // upload, -21 for a cancel and -7 for an exception outside the version-specific
             // blocks.
             ActivityLogData _activityLogData = new ActivityLogData();
             _activityLogData.SourcePath = _sourcePath;
             _activityLogData.DestinationPath = targetFile.Path;
            // Declared outside the try so the finally block can close it whichever branch or
            // exception ends the attempt.
            System.IO.FileStream sourceFilefs = null;

            try
             {
                 // Walks from file to list to site to request manager. An exception anywhere in
                 // this chain skips all upload branches and is recorded as -7 by the outer catch.
                 _spversionfamily = _targetFile.GetList().GetSite().RequestManager.GetVersionFamily();
                 if (string.IsNullOrEmpty(_errorMessage))
                     {
                     // Opened read-only with FileShare.Read, so other readers can still open the
                     // source file during the upload but writers are locked out. The stream is
                     // closed once the import attempt ends.
                     sourceFilefs = System.IO.File.Open(_sourcePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
                     //import document library file into SharePoint 2007/2010
                     if ((_spversionfamily == SPVersionFamily.SP2010) || (_spversionfamily == SPVersionFamily.SP2007))
                     {
                         try
                         {
                             // Decides the streaming flag for the 2007/2010 upload call; the other
                             // version families do not read it.
                             bool bufferingAllowed = false; 
                            
                             // A task-level NotConfigured value defers to the product-wide
                             // setting; any other task value is decided by size in the else
                             // branch.
                             if (_bufferingOption == TaskBufferingOptions.NotConfigured)
                             {
                                 // Only an explicit Disabled global setting turns buffering off.
                                 // ConditionalEnabled and any other global value allow it.
                                 if (_productglobalSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.ConditionalEnabled)
                                 {
                                     bufferingAllowed = true;
                                 }
                                 else if (_productglobalSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.Disabled)
                                 {
                                     bufferingAllowed = false;
                                 }
                                 else
                                 {
                                     bufferingAllowed = true;
                                 }
                              }
                             else
                             {
                                 // With a task-level setting, buffering is allowed only when the
                                 // record's Size exceeds _bufferingMaxSize and the option is
                                 // False. For example, Size 10 with max 5 and option False gives
                                 // true. Option True gives false whatever the size.
                                 if (_activityLogData.Size > _bufferingMaxSize && _bufferingOption == TaskBufferingOptions.False)
                                     bufferingAllowed = true;
                                 else
                                     bufferingAllowed = false;
                             }
                             // Streaming is the inverse of buffering. Example: a Disabled global
                             // setting with NotConfigured task option gives bufferingAllowed
                             // false, so streamUploading is true.
                             bool streamUploading = !bufferingAllowed;
                             // This overload takes the error message before the flags. Because
                             // _importErrorMessage is a string passed by value, nothing the call
                             // writes into its parameter reaches this method.
                             _importResult = _targetFile.ImportDocumentLibraryFile(sourceFilefs, _importErrorMessage, true, streamUploading);
                             if (_importResult == true)
                             {
                                 // The 2007/2010 branch writes its result inside the try, so a
                                 // thrown exception skips this and leaves the -70 code from the
                                 // catch.
                                 _activityLogData.Result = 1;
                                 _activityLogData.Status = Names.Success;
                             }
                             else
                             {
                                 _activityLogData.Result = -1;
                                 _activityLogData.Status = Names.Failure;
                             }
                         }
                         catch (Exception ex)
                         {
                             _importResult = false;
                             // -70 lets the log tell an exception thrown by the 2007/2010 upload
                             // apart from an exception in the outer setup, which gets -7.
                             _activityLogData.Result = -70;
                             _activityLogData.Status = Names.Failure;
                             _activityLogData.Remarks = ex.Message;
                         }
                     }
                     //import document library file into SharePoint 2013
                     else if (_spversionfamily == SPVersionFamily.SP2013)
                     {
                         try
                         {
                             // Passes true for overwrite only when _fileOption is Overwrite; every
                             // other existing-file option passes false.
                             _importResult = _targetFile.ImportDocumentLibraryFile(sourceFilefs, true, false, _fileOption == ExistingFileSettingsOptions.Overwrite , _importErrorMessage);
                         }
                         catch (Exception ex)
                         {
                             // The if/else after this catch still runs. Since _importResult is
                             // false, it rewrites Result -1 and Status Failure again, while the
                             // exception text stays in Remarks.
                             _importResult = false;
                             _activityLogData.Result = -1;
                             _activityLogData.Remarks = ex.Message;
                             _activityLogData.Status = Names.Failure;
                         }
                         // When the call returns false without throwing, a failure is written.
                         if (_importResult == true)
                         {
                             _activityLogData.Result = 1;
                             _activityLogData.Status = Names.Success;
                         }
                         else
                         {
                             _activityLogData.Result = -1;
                             _activityLogData.Status = Names.Failure;
                         }
                     }
                         //import document library file into other versions
                     else 
                     {
                         try
                         {
                             // The same overload and overwrite rule as the 2013 branch are used
                             // for Unknown and any other version family.
                             _importResult = _targetFile.ImportDocumentLibraryFile(sourceFilefs, true, false, _fileOption == ExistingFileSettingsOptions.Overwrite, _importErrorMessage);
                             // _errorMessage is still empty at this point, so this branch runs
                             // when the call returned false. Result and Status are not set
                             // to success here.
                             if (!_importResult || !string.IsNullOrEmpty(_errorMessage))
                             {
                                 _importResult = false;
                                 _activityLogData.Result = -1;
                                 _activityLogData.Status = Names.Failure;
                                 _activityLogData.Remarks = _errorMessage;
                                 _activityLogData.Info = string.Empty;
                             }
                             else
                             {
                                 _importResult = true;
                             }

                         }
                         catch (Exception ex)
                         {
                             // Info is cleared in both failure paths of this branch, so no
                             // informational text from earlier steps is logged with a failure.
                             _importResult = false;
                             _activityLogData.Result = -1;
                             _activityLogData.Status = Names.Failure;
                             _activityLogData.Remarks = ex.Message;
                             _activityLogData.Info = string.Empty;
                         }
                     }

                 }
                 else
                 {
                     _activityLogData.Result = -21;
                     _activityLogData.Status = Names.OperationCanceled;
                     _activityLogData.Remarks = _errorMessage; 
                 }
             }
             catch (Exception ex)
             {
                 // Reached when the version lookup or File.Open throws, for example a missing or
                 // locked source file. This is the only path here that also writes to the error
                 // log.
                 _activityLogData.Result = -7;
                 _activityLogData.Remarks = ex.Message;
                 _activityLogData.Status = Names.Failure;
                 ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ImportProcess, Names.ImportProcessData_File, ex.Message);
             }
             finally
             {
                 // The stream is null when File.Open was never reached or threw, so Close runs
                 // only on a stream that was actually opened.
                 if (sourceFilefs != null)
                 {
                     sourceFilefs.Close();
                 }
             }
             // Runs after the stream is closed, for success and caught failures alike, so the
             // activity record is tracked once per call.
             TrackProcess(_activityLogData) ;
             return _importResult;
         }

        #endregion

        #region Property Methods

        /// <summary>
        /// Gets the allowed string value for the given task buffering option
        /// </summary>
        /// <param name="value">Task buffering option</param>
        /// <returns>allowed string value</returns>
        private string GetAllowStreamBuffering(TaskBufferingOptions value)
        {
            // Maps the enum to display text. True gives Names.Yes, False gives Names.No, and
            // NotConfigured or any other value gives Names.NotUsed.
            string _value = string.Empty;
            if (value == TaskBufferingOptions.True)
            {
                _value = Names.Yes;
            }
            else if (value == TaskBufferingOptions.False)
            {
                _value = Names.No;
            }
            else
            {
                _value = Names.NotUsed; ;
            }
            return _value;
        }

        /// <summary>
        /// Gets the task buffering option enumeration for the given allowed string value
        /// </summary>
        /// <param name="value">Allowed string value</param>
        /// <returns>Task buffering option enumeration</returns>
        private TaskBufferingOptions GetAllowStreamBuffering(string value)
        {
             TaskBufferingOptions _value = TaskBufferingOptions.NotConfigured;
            // Inverse of the overload above, matching Names.Yes and Names.No case-insensitively
            // under the invariant culture. Any other text, including Names.NotUsed, gives
            // NotConfigured.
            if(string.Equals(value,Names.Yes,StringComparison.InvariantCultureIgnoreCase))
            {
                _value = TaskBufferingOptions.True;
            }
            else if(string.Equals(value,Names.No,StringComparison.InvariantCultureIgnoreCase)) 
            {
                _value = TaskBufferingOptions.False;
            }
            else
            {
               _value = TaskBufferingOptions.NotConfigured;
            }
            return _value;
        }

        /// <summary>
        /// Renames a file item in SharePoint 2007/2010
        /// </summary>
        /// <param name="file">File object</param>
        /// <param name="newName">New file name</param>
        private string Rename(ref File file, string newName)
        {
            // Returns an empty string on success and a non-empty message on failure. Callers
            // therefore test the string, not a bool.
            string _errorMessage = string.Empty;
            try
            {
                // A null or empty new name skips the rename entirely and returns the empty string,
                // which callers read as success.
                if ((newName != null) && !string.IsNullOrEmpty(newName))
                {
                    // A name containing Names.SpecialCharOnlyPeriod is rejected locally, without
                    // calling the server.
                    if (newName.Contains(Names.SpecialCharOnlyPeriod))
                    {
                        _errorMessage = Names.InvalidItemName + StringFormat.Quotes(newName) + Names.RenameErrorMessage;
                    }
                    else
                    {
                        file.Rename(newName);
                    }
                }
            }
            catch (SoapException fex)
            {
                _errorMessage = fex.Detail.InnerText;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ImportProcess, Names.ImportProcessData_Error,
                    new object[] { Names.ErrorWhileDelete, file.Path, _errorMessage });
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ImportProcess, Names.ImportProcessData_Error,
                    new object[] { Names.ErrorWhileRename, file.Path, _errorMessage });
            }
            // Any failure, including the local validation message, is replaced by one generic
            // message quoting newName. The detailed exception text survives only in the error log
            // entries written above.
            if (!string.IsNullOrEmpty(_errorMessage))
            {
                _errorMessage = Names.ErrorWhileRenamingFile + StringFormat.Quotes(newName) ;
            }
            return _errorMessage;
        }
        /// <summary>
        /// Checks out a file item in SharePoint 2007/2010
        /// </summary>
        /// <param name="file">File object</param>
        /// <returns>Checkout status</returns>
        private string CheckOut(File file)
        {
            // Same contract as Rename: an empty string means the check-out succeeded.
            bool _checkOutResult = false;
            string _errorMessage = string.Empty;
            try
            {
                _checkOutResult = file.CheckOut();
            }
            catch (SoapException fex)
            {
                _errorMessage = fex.Detail.InnerText;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
            }
            // A false result without an exception gets the WithoutError message. An exception's
            // text is appended after the prefix instead.
            if (!_checkOutResult)
            {
                if (!string.IsNullOrEmpty(_errorMessage))
                {
                    _errorMessage = Names.ErrorOccuredWhileCheckingOutFile + _errorMessage;
                }
                else
                {
                    _errorMessage = Names.ErrorOccuredWhileCheckingOutFileWithoutError;
                }
            }
            return _errorMessage;
        }
        /// <summary>
        /// Undo checkout of a file item in SharePoint 2007/2010
        /// </summary>
        /// <param name="file">File object</param>
        /// <param name="undoCheckOutErrorMessage">Undo checkout error message</param>
        /// <returns>Undo checkout status</returns>
        private bool UndoCheckOut(File file, ref string undoCheckOutErrorMessage)
        {
            // The result comes from file.UndoCheckOut, and both catches force it to false, so an
            // exception always counts as failure.
            bool _undoCheckOutResult = true;
            string _errorMessage = string.Empty;
            try
            {
                _undoCheckOutResult = file.UndoCheckOut();
            }
            catch (SoapException fex)
            {
                // Falls back to the exception's own message when the SOAP fault has no Detail
                // element.
                _errorMessage = fex.Detail != null ? fex.Detail.InnerText : fex.Message;
                _undoCheckOutResult = false;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                _undoCheckOutResult = false;
            }
            finally
            {
                // The ref message is set only on failure, so on success the caller's variable
                // keeps whatever value it already had.
                if (!_undoCheckOutResult)
                {
                    undoCheckOutErrorMessage = Names.UndoCheckOutErrorMessage;
                    if (_errorMessage != string.Empty)
                    {
                        undoCheckOutErrorMessage = undoCheckOutErrorMessage + Names.ImportProcessData_Space + _errorMessage;
                    }
                }
            }
            return _undoCheckOutResult;
        }

        /// <summary>
        /// Check-in file item in SharePoint 2007/2010
        /// </summary>
        /// <param name="file">File object</param>
        /// <param name="checkInComment">Check-in comments to be used for file check-in</param>
        /// <returns>Check-in status</returns>
        private string CheckIn(File file, string checkInComment = "")
        {
            // Expands placeholders in the comment through GetImportComments without slash
            // doubling, then checks in. An empty return string means success.
            bool _checkInResult = false;
            string _errorMessage = string.Empty;
            string _checkInComments = string.Empty;
            try
            {
                // If expansion fails, GetImportComments returns an empty string, so the check-in
                // still goes ahead with an empty comment.
                _checkInComments = GetImportComments(checkInComment, false);
                _checkInResult = file.CheckIn(_checkInComments);
            }
            catch (SoapException fex)
            {
                _errorMessage = fex.Detail.InnerText;
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
            }
            if (!_checkInResult)
            {
                if (!string.IsNullOrEmpty(_errorMessage))
                {
                    _errorMessage = Names.ErrorOccuredWhileCheckInFile + _errorMessage;
                }
                else
                {
                    _errorMessage = Names.ErrorOccuredWhileCheckingInFile;
                }
            }
            return _errorMessage;
        }
        /// <summary>
        /// Checkin file forcefully in SharePoint 2010
        /// </summary>
        /// <param name="file">File object</param>
        /// <param name="checkInComment">Checkin comments to be used</param>
        /// <returns>Checkin error message</returns>
        private string OverwriteCheckIn(File file, string checkInComment)
        {
            bool _checkInResult = false;
            string _errorMessage = string.Empty;
            string _checkInComments = string.Empty;
            
            try
            {
                // The comment is expanded before the first attempt so the same expanded text can
                // be reused by the fallback in the catch below.
                _checkInComments = GetImportComments(checkInComment, false);
                _checkInResult = file.OverwriteCheckIn(_checkInComments);
            }
            catch (SoapException fex)
            {
                _errorMessage = fex.Detail.InnerText;
            }
            catch (Exception ex)
            {
                // Only a non-SOAP exception triggers the fallback. A SOAP fault is reported
                // directly with its Detail text.
                if(!_checkInResult)
                {
                    string overwriteCheckinErrorMessageVersionBased = ex.Message;
                    // The original exception text is the starting message. If the fallback
                    // succeeds, _errorMessage stays empty and the method returns an empty string.
                    // If it fails, the fallback's message, or the original text if unchanged,
                    // becomes the error.
                    _checkInResult = OverwriteCheckInFailSafe(file, _checkInComments, ref overwriteCheckinErrorMessageVersionBased);
                    if(!_checkInResult)
                        _errorMessage = overwriteCheckinErrorMessageVersionBased;
                }
            }
            if (!_checkInResult)
            {
                if (!string.IsNullOrEmpty(_errorMessage))
                {
                    _errorMessage = Names.ErrorOccuredWhileOverwriteCheckInFile + _errorMessage;
                }
                else
                {
                    _errorMessage = Names.ErrorOccuredWhileOverwriteCheckingInFile;
                }
            }
            return _errorMessage;
        }


        /// <summary>
        /// Tries to perform checkin overwrite using the metadata updater
        /// </summary>
        /// <param name="file">File object</param>
        /// <param name="comments">Comments to be used</param>
        /// <param name="errorMessage">Error message</param>
        /// <returns></returns>
        private bool OverwriteCheckInFailSafe(File file, string comments, ref string errorMessage)
        {
            // Returns false without trying when there is no updater or it cannot update system
            // metadata. errorMessage is then left unchanged, so the caller keeps its original
            // text.
            bool _checkedIn = false;
            if ((_x64updater != null) && _x64updater.CanUpdateSystemMetadata)
            {
                try
                {
                    // The updater works from the file path rather than the File object and may
                    // rewrite errorMessage through the ref parameter.
                    _checkedIn = _x64updater.OverwriteCheckIn(file.Path, comments, ref errorMessage);
                }
                catch (Exception ex)
                {
                    _checkedIn = false;
                    // An exception here is logged but not copied into errorMessage, so the caller
                    // reports whatever message it passed in.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.OverwriteCheckInFailover, ex.Message);
                }
            }
            return _checkedIn;
        }
        ///<summary>
        ///Gets parsed comments for a given input comments
        ///This is takes input comments and return the comments with all variables replaced with values
        ///</summary>
        private string GetImportComments(string comments, bool isReplaceSlash)
        {
            // Replaces Names.TaskNameTag, Names.UserNameTag, Names.CheckInTimeTag and
            // Names.CheckInTimeShortTag with _taskName, _userName and _actionTime. Both time tags
            // get the same _actionTime.ToString() text in the current culture.
            string _parsedComments = string.Empty;

            try
            {
                _parsedComments = comments;
                if (isReplaceSlash)
                {
                    // Slashes in the template are doubled first, before any tag is replaced, so
                    // task name and time values inserted afterwards are not doubled. The user name
                    // gets its own doubling below.
                    _parsedComments = _parsedComments.Replace(Names.FwdSlash,Names.DoubleFwdSlash);
                    _parsedComments = _parsedComments.Replace(Names.TaskNameTag,_taskName);
                    // The short time tag gets the same full ToString text as the long one. Neither
                    // tag uses a shorter format.
                    _parsedComments = _parsedComments.Replace(Names.CheckInTimeTag, _actionTime.ToString());
                    _parsedComments = _parsedComments.Replace(Names.CheckInTimeShortTag, _actionTime.ToString());
                    if (_userName.Contains(Names.DoubleFwdSlash))
                    {
                        _parsedComments = _parsedComments.Replace(Names.UserNameTag,_userName);
                    }
                    else
                    {
                        _parsedComments = _parsedComments.Replace(Names.UserNameTag,_userName.Replace(Names.FwdSlash,Names.DoubleFwdSlash));
                    }
                }
                else
                {
                
                    // Without slash doubling, the user name is inserted as is. For example, a name
                    // with one Names.FwdSlash keeps it single.
                    _parsedComments = _parsedComments.Replace(Names.TaskNameTag,_taskName);
                    _parsedComments = _parsedComments.Replace(Names.UserNameTag,_userName);
                    _parsedComments = _parsedComments.Replace(Names.CheckInTimeTag, _actionTime.ToString());
                    _parsedComments = _parsedComments.Replace(Names.CheckInTimeShortTag, _actionTime.ToString());
                }
            }
            catch (Exception ex)
            {
                // Any exception, such as null comments or a null field reaching Replace, yields an
                // empty string rather than the unexpanded template.
                _parsedComments = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.ErrorOccuredWhileParseComment, ex.Message);
            }

            return _parsedComments;
        }
        ///<summary>
        ///Gets parsed Approver Comments for a given input comments
        ///This is takes input comments and return the comments with all variables replaced with values
        ///</summary>

        
        private string GetApproverComments(string Approvercomments, string approvalStatus, bool isReplaceSlash)
        {
            // Expands Names.ApprovalStatus first, then the same task, user and time tags as
            // GetImportComments. No slash doubling is done, and any failure returns an empty
            // string after logging.
            string _ApproverComments = string.Empty;

            try
            {
                _ApproverComments = Approvercomments;
               
                _ApproverComments = _ApproverComments.Replace(Names.ApprovalStatus, approvalStatus);
                _ApproverComments = _ApproverComments.Replace(Names.TaskNameTag, _taskName);
                _ApproverComments = _ApproverComments.Replace(Names.UserNameTag, _userName);
                _ApproverComments = _ApproverComments.Replace(Names.FileNameTag, _actionTime.ToString());
                _ApproverComments = _ApproverComments.Replace(Names.CheckInTimeTag, _actionTime.ToString());
                _ApproverComments = _ApproverComments.Replace(Names.CheckInTimeShortTag, _actionTime.ToString());
            }
            catch (Exception ex)
            {
                _ApproverComments = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.ErrorOccuredWhileParseComment, ex.Message);
            }

            return _ApproverComments;
        }
        /// <summary>
        /// Gets the file path name from file full name
        /// </summary>
        /// <param name="_isFileName">true if mapping source is file, else false</param>
        /// <param name="m_sourcepath">mapping source path</param>
        /// <returns>file path name</returns>
        private string GetNameFromPath(bool _isFileName, string m_sourcepath)
        {
            // For a file, returns the last segment after Names.FwdSlash. For a folder mapping,
            // returns the segment before the last one. Any exception yields an empty string.
            string _path_strFolder = string.Empty;
            string cleanSourcepath = string.Empty;
            string cleanDestinationpath = string.Empty;
            string target_StrfilesName = string.Empty;
            string TargetfilesName = string.Empty;

            try
            {
                if (_isFileName)
                {
                    // With no Names.FwdSlash in the path, LastIndexOf gives -1 and the +1 makes
                    // the whole path the name.
                    target_StrfilesName = m_sourcepath.Substring(m_sourcepath.LastIndexOf(Names.FwdSlash) + 1);
                    // The extension is stripped only when the path exists as a local file. For
                    // example, an existing path ending in report.docx yields report, while a
                    // missing one keeps report.docx. An existing name with no Names.Dot makes
                    // Substring throw, and the result is empty.
                    if (Model.IO.File.Exists(m_sourcepath))
                    {
                        _path_strFolder = target_StrfilesName.Substring(0, target_StrfilesName.LastIndexOf(Names.Dot));
                    }
                    else
                    {
                        _path_strFolder = target_StrfilesName;
                    }
                }

                else
                {
                    // Drops the last segment and then takes the last remaining one, so segments a,
                    // b, c give b, the parent folder's name. A path with no separator throws here
                    // and returns empty.
                    string var = m_sourcepath.Substring(0, m_sourcepath.LastIndexOf(Names.FwdSlash));
                    _path_strFolder = var.Substring(var.LastIndexOf(Names.FwdSlash) + 1);
                }
            }

            catch (Exception ex)
            {
                _path_strFolder = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.ErrorOccuredWhileParseComment, ex.Message);
            }
            return _path_strFolder;
        }

        private bool DeleteFile(File file, ref string deleteFileErrorMessage)
        {
            // Same contract as UndoCheckOut: a bool result, with deleteFileErrorMessage set only
            // on failure and the exception text appended after a space.
            bool _deleteFileResult = true;
            string _errorMessage = string.Empty;
            try
            {
                _deleteFileResult = file.Delete();
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                _deleteFileResult = false;
            }
            finally
            {
                // Runs in finally, after either catch has already forced the result to false, so
                // both exception and false-return failures produce the message.
                if (!_deleteFileResult)
                {
                    deleteFileErrorMessage = Names.DeleteFileErrorMessage;
                    if (_errorMessage != string.Empty)
                    {
                        deleteFileErrorMessage = deleteFileErrorMessage + Names.ImportProcessData_Space + _errorMessage;
                    }
                }
            }
            return _deleteFileResult;
        }

        private bool DeleteFolder(Folder folder, ref string deleteFolderErrorMessage)
        {
            // Mirrors DeleteFile for folders, including the ref message that is written only on
            // failure.
            bool _deleteFolderResult = true;
            string _errorMessage = string.Empty;
            try
            {
                _deleteFolderResult = folder.Delete();
            }
            catch (Exception ex)
            {
                _errorMessage = ex.Message;
                _deleteFolderResult = false;
            }
            finally
            {
                if (!_deleteFolderResult)
                {
                    deleteFolderErrorMessage = Names.DeleteFileErrorMessage;
                    if (_errorMessage != string.Empty)
                    {
                        deleteFolderErrorMessage = deleteFolderErrorMessage + Names.ImportProcessData_Space + _errorMessage;
                    }
                }
            }
            return _deleteFolderResult;
        }

        /// <summary>
        /// Gets string content inside <String></String> tag pair
        ///  from error message received from SharePoint Webservice API
        ///  implementation as SharePoint throws the raw error message from the SQL server, 
        ///  which contains the key error string sandwiched between <String></String> tags.
        /// </summary>
        /// <param name="value">Input string</param>
        /// <returns></returns>
        private string GetStrBetweenTags(string value)
        {
            // Both the opening tag and the closing tag (the one with Names.Forwardslash) must
            // occur somewhere in the text; otherwise Names.BlankString is returned.
            if (value.Contains(Names.OpeningAngleBracket + Names.String + Names.ClosingAngleBracket) && value.Contains(Names.OpeningAngleBracket + Names.Forwardslash + Names.String + Names.ClosingAngleBracket))
            {
                // startIndex points just past the first opening tag, so the tag itself is excluded
                // from the result.
                int startIndex = value.IndexOf(Names.OpeningAngleBracket + Names.String + Names.ClosingAngleBracket) + (Names.OpeningAngleBracket + Names.String + Names.ClosingAngleBracket).Length;
                string remainingStr = value.Substring(startIndex);
                // Searches for the closing tag only after the opening tag. With two tag pairs,
                // only the first pair's content is returned.
                return remainingStr.Substring(0, remainingStr.IndexOf(Names.OpeningAngleBracket + Names.Forwardslash + Names.String + Names.ClosingAngleBracket));
            }
            return Names.BlankString;
        }

        private bool PersistSystemUser(File file, string fileCreatedById, string fileModifiedById)
        {
            bool _updateResult = true;

            // Does nothing without an updater able to write system metadata. The method returns
            // true on every path and does not read the update call's outcome.
            if ((_x64updater != null) && _x64updater.CanUpdateSystemMetadata)
            {
                // The block runs when at least one id is non-empty and not the null marker.
                if ((!string.Equals(fileCreatedById, Names.ContentNull, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.IsNullOrEmpty(fileCreatedById)) || (!string.Equals(fileModifiedById, Names.ContentNull, StringComparison.InvariantCultureIgnoreCase) &&
                        !string.IsNullOrEmpty(fileModifiedById)))
                {
                    // With no mapping settings the update is skipped, but the method still returns
                    // true.
                    if (_mappingSettings != null)
                    {
                        SPMetadataUpdateDetails _updateParams = new SPMetadataUpdateDetails();
                        _updateParams.UpdateType = SPMetadataUpdateType.UpdateSystemUsers;
                        // Both import flags give the combined flag value. CreatedBy alone gives
                        // UpdateCreatedBy. Every other case, including neither flag set, gives
                        // UpdateLastModifiedBy.
                        if (_mappingSettings.MetadataSettings.ImportFileCreatedBy &&
                            _mappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            _updateParams.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else if (_mappingSettings.MetadataSettings.ImportFileCreatedBy)
                        {
                            _updateParams.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        }
                        else
                        {
                            _updateParams.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }

                        // Both ids are passed even when one is empty or the null marker;
                        // SystemUserUpdateType decides which one the updater uses.
                        _updateParams.CreatedBy = fileCreatedById;
                        _updateParams.ModifiedBy = fileModifiedById;

                        _x64updater.UpdateSystemMetadata(file.Path, _updateParams);
                    }
                }
            }
            return _updateResult;
        }


        /// <summary>
        /// Fetches file owner from the target file
        /// </summary>
        /// <param name="filePath">Target file path</param>
        /// <param name="ownerValue">File owner user name</param>
        /// <returns></returns>
        private string FetchFileOwnerValue(string filePath, ref string ownerValue)
        {
            // Returns an error string that is empty on success, and delivers the owner through
            // ownerValue. Files and directories are both handled.
            System.Security.Principal.IdentityReference file_owner = null;
            string errorMessage = string.Empty;

            try
            {
                // Cleared first so a failed lookup cannot leave a value from the caller's earlier
                // use.
                ownerValue = string.Empty;
                try
                {
                    // Tried as a file first, then as a directory. A path that is neither leaves
                    // ownerValue empty, which produces FileOwnerNotConfigured below.
                    if (Model.IO.File.Exists(filePath))
                    {
                        System.IO.FileInfo _fileInfo = null;
                        _fileInfo = new System.IO.FileInfo(filePath);
                        if (_fileInfo.Exists)
                        {
                            System.Security.AccessControl.FileSecurity access = _fileInfo.GetAccessControl(System.Security.AccessControl.AccessControlSections.Owner);
                            // Translating to NTAccount yields an account name rather than a
                            // security identifier.
                            file_owner = access.GetOwner(typeof(System.Security.Principal.NTAccount));
                            ownerValue = file_owner.Value;
                        }

                    }
                    else if (Model.IO.Directory.Exists(filePath))
                    {
                        System.IO.DirectoryInfo _directoryInfo = new System.IO.DirectoryInfo(filePath);
                        if (_directoryInfo.Exists)
                        {
                            System.Security.AccessControl.DirectorySecurity access = _directoryInfo.GetAccessControl(System.Security.AccessControl.AccessControlSections.Owner);
                            file_owner = access.GetOwner(typeof(System.Security.Principal.NTAccount));
                            ownerValue = file_owner.Value;
                        }

                    }
                }
                catch (System.IO.PathTooLongException)
                {
                    //handle the long pathes issue
                    
                    if(_propertyBag == null || _propertyBag.Count == 0)
                    {
                        // The properties are held in the _propertyBag field and loaded only when
                        // that field is null or empty. A bag that is already filled is used as it
                        // stands, without reloading.
                        _propertyBag = Model.IO.File.GetSpecificFileProperties(filePath);
                    }
                    
                    // TryGetValue sets ownerValue to null when the key is missing, which the check
                    // below turns into FileOwnerNotConfigured.
                    _propertyBag.TryGetValue(Names.NT_FSO_FILE_OWNER, out ownerValue);
                }
                catch (Exception ex)
                {
                    // This inner catch logs but leaves errorMessage empty, so the method returns
                    // FileOwnerNotConfigured rather than the exception text.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.ErrorOccuredWhileExport,
                        new object[] { filePath, ex.Message });
                }
            }

            catch (Exception ex)
            {
                // Reached only by exceptions from outside the inner try, for example from the
                // property loading in the long-path handler.
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Names.ProductName, Names.ErrorOccuredWhileExport,
                    new object[] { filePath, ex.Message });
            }
            finally
            {
                file_owner = null;
            }

            if (!string.IsNullOrEmpty(errorMessage))
            {
                // The exception text is inserted into the Names.ErrorOccuredWhileFecthingFileOwner
                // template with string.Format.
                errorMessage = string.Format(Names.ErrorOccuredWhileFecthingFileOwner, errorMessage);
            }
            else if (string.IsNullOrEmpty(ownerValue))
            {
                // This branch also covers a lookup that ran without error but found no owner.
                errorMessage = Names.FileOwnerNotConfigured;
            }
            return errorMessage;
        }

        /// <summary>
        /// Gets alternate system user id
        /// </summary>
        /// <param name="list">List object</param>
        /// <param name="value">Value for searching user</param>
        /// <param name="loginName">Login name of valid user</param>
        /// <returns>Alternate user id</returns>
        private string GetAlternateSystemUserID(XPlicaList list, string value, ref string loginName)
        {
            // Looks up the user through the site with the MatchIC query type, and the site call
            // fills loginName through the ref. Exceptions from the lookup are not caught here.
            string _alternateUserID = string.Empty;
                _alternateUserID = list.GetSite().GetSystemUserIDByName(value, UserIDQueryType.MatchIC, ref loginName);
            return _alternateUserID;
        }
        /// <summary>
        /// Gets target name in the A B C format
        /// </summary>
        /// <param name="targetFormat">target name foramt</param>
        /// <param name="firstName">first name</param>
        /// <param name="lastName">last name</param>
        /// <param name="initials">middle name</param>
        /// <returns>target name</returns>
        private string GetTargetName(string targetFormat, string firstName, string lastName, string initials)
        {
            // Builds a display name from parts in the requested layout. For example,
            // FirstnameCommaLastname with Ann and Lee gives Ann, then Names.Comma,
            // Names.Whitespace and Lee.
            string _targetName = string.Empty;

            switch (targetFormat)
            {
                case Names.FirstnameLastname:
                    {
                        _targetName = firstName + Names.Whitespace + lastName;
                        break;
                    }
                case Names.LastnameFirstname:
                    {
                        _targetName = lastName + Names.Whitespace + firstName;
                        break;
                    }
                case Names.FirstnameCommaLastname:
                    {
                        // The comma layouts differ only in the Names.Whitespace added after
                        // Names.Comma, and each has a matching NoSpace case below.
                        _targetName = firstName + Names.Comma + Names.Whitespace + lastName;
                        break;
                    }
                case Names.LastnameCommaFirstname:
                    {
                        _targetName = lastName + Names.Comma + Names.Whitespace + firstName;
                        break;
                    }
                case Names.FirstnameDotLastname:
                    {
                        _targetName = firstName + Names.StringDot + lastName;
                        break;
                    }
                case Names.LastnameDotFirstname:
                    {
                        _targetName = lastName + Names.StringDot + firstName;
                        break;
                    }
                case Names.FirstnameCommaNoSpaceLastname:
                    {
                        _targetName = firstName + Names.Comma + lastName;
                        break;
                    }
                case Names.LastnameCommaNoSpaceFirstname:
                    {
                        _targetName = lastName + Names.Comma + firstName;
                        break;
                    }
                case Names.FirstnamePeriodLastname:
                    {
                        _targetName = firstName + Names.Dot + lastName;
                        break;
                    }
                case Names.LastnamePeriodFirstname:
                    {
                        _targetName = lastName + Names.Dot + firstName;
                        break;
                    }
                case Names.FirstnameMiddleInitialLastname:
                    {
                        // Initials sit between two Names.Whitespace values. An empty initials
                        // argument therefore leaves two separators in a row between first and last
                        // name.
                        _targetName = firstName + Names.Whitespace + initials + Names.Whitespace + lastName;
                        break;
                    }
                case Names.LastnameMiddleInitialFirstname:
                    {
                        _targetName = lastName + Names.Whitespace + initials + Names.Whitespace + firstName;
                        break;
                    }
                case Names.MiddleInitialFirstnameLastname:
                    {
                        _targetName = initials + Names.Whitespace + firstName + Names.Whitespace + lastName;
                        break;
                    }
                case Names.MiddleInitialLastnameFirstname:
                    {
                        _targetName = initials + Names.Whitespace + lastName + Names.Whitespace + firstName;
                        break;
                    }
                case Names.LastnameCommaWhitespaceMiddleInitialFirstname:
                    {
                        _targetName = lastName + Names.Comma + Names.Whitespace + initials + Names.Whitespace + firstName;
                        break;
                    }
                case Names.LastnameCommaFirstnameMiddleInitial:
                    {
                        _targetName = lastName + Names.Comma + Names.Whitespace + firstName + Names.Whitespace + initials;
                        break;
                    }
                default:
                    {
                        // An unknown target format gives an empty name, unlike GetFormattedValue,
                        // which returns its input for an unknown source format.
                        _targetName = string.Empty;
                        break;
                    }
            }
            return _targetName;
        }

        /// <summary>
        /// Gets formatted value based on source and target format
        /// </summary>
        /// <param name="sourceUserName">source username</param>
        /// <param name="sourceFormat">source username format</param>
        /// <param name="targetFormat">expected username format</param>
        /// <returns>formatted username value</returns>
        private string GetFormattedValue(string sourceUserName, string sourceFormat, string targetFormat)
        {
            // Splits the source name by the separator its format implies, assigns the parts by
            // position, then hands them to GetTargetName. No part is trimmed.
            string _targetUserName = string.Empty;
            string temp_firstName = string.Empty;
            string temp_lastName = string.Empty;
            string temp_middleName = string.Empty;
            string[] values;
            switch (sourceFormat)
            {
                case Names.FirstnameLastname:
                    {
                        // Two-part formats pass empty initials. For example, Ann Lee split on a
                        // space gives first Ann and last Lee. A middle-initial target format would
                        // then get an empty middle part.
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;
                    }
                case Names.LastnameFirstname:
                    {
                        // The reversed formats read the same positions the other way round, so Lee
                        // Ann gives first Ann and last Lee.
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.FirstnameCommaLastname:
                    {
                        // A space after the comma is kept, because this case splits on the comma
                        // only. Lee, Ann in the reversed case gives first name " Ann" with its
                        // leading space.
                        values = sourceUserName.Split(',');
                        temp_firstName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.LastnameCommaFirstname:
                    {
                        values = sourceUserName.Split(',');
                        temp_firstName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.FirstnameDotLastname:
                    {
                        values = sourceUserName.Split('.');
                        temp_firstName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.LastnameDotFirstname:
                    {
                        values = sourceUserName.Split('.');
                        temp_firstName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.FirstnameCommaNoSpaceLastname:
                    {
                        values = sourceUserName.Split(',');
                        temp_firstName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.LastnameCommaNoSpaceFirstname:
                    {
                        values = sourceUserName.Split(',');
                        temp_firstName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.FirstnamePeriodLastname:
                    {
                        values = sourceUserName.Split('.');
                        temp_firstName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.LastnamePeriodFirstname:
                    {
                        values = sourceUserName.Split('.');
                        temp_firstName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, "");
                        break;

                    }
                case Names.FirstnameMiddleInitialLastname:
                    {
                        // Three-part formats need exactly the first three space-separated parts.
                        // Ann B Lee gives first Ann, middle B and last Lee.
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[0];
                        temp_middleName = values[1];
                        temp_lastName = values[2];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                case Names.LastnameMiddleInitialFirstname:
                    {
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[2];
                        temp_middleName = values[1];
                        temp_lastName = values[0];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                case Names.MiddleInitialFirstnameLastname:
                    {
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[1];
                        temp_middleName = values[0];
                        temp_lastName = values[2];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                case Names.MiddleInitialLastnameFirstname:
                    {
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[2];
                        temp_middleName = values[0];
                        temp_lastName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                case Names.LastnameCommaWhitespaceMiddleInitialFirstname:
                    {
                        // Splits on spaces and then cuts the comma from the first part. Lee, B Ann
                        // gives last Lee, middle B and first Ann.
                        values = sourceUserName.Split(' ');
                        temp_firstName = values[2];
                        temp_lastName = values[0].Substring(0, values[0].LastIndexOf(','));
                        temp_middleName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                case Names.LastnameCommaFirstnameMiddleInitial:
                    {
                        // Same split as the case above with first and middle swapped. Lee, Ann B
                        // gives last Lee, first Ann and middle B.
                        values = sourceUserName.Split(' ');
                        temp_middleName = values[2];
                        temp_lastName = values[0].Substring(0, values[0].LastIndexOf(','));
                        temp_firstName = values[1];
                        _targetUserName = GetTargetName(targetFormat, temp_firstName, temp_lastName, temp_middleName);
                        break;

                    }
                default:
                    {
                        // An unrecognised source format returns the name unchanged, whatever the
                        // target format is.
                        _targetUserName = sourceUserName;
                        break;
                    }
            }
            return _targetUserName;
        }

        #endregion
    }
}
