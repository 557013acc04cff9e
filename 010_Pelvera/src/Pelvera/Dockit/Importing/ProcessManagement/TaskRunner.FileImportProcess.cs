/*
 * Moves one source file into its destination library in two stages that share TaskRunner fields
 * such as _list, _mappingSettings, _x64updater, _taskType and _fileOption. FileImportProcess opens
 * the local file and picks an upload path from the request type, the destination content type and
 * the task type. It stages system metadata on the remote file, uploads, and writes SUCCESS and
 * Tracker back into the item it was given. FileUpdateProcess reads that flag and tracker from the
 * same item, then reapplies metadata, checks the file in, assigns permissions, and records counts
 * and statistics. For a drop-off library it routes the file through DropOffLibraryImportProcess
 * before moving or deleting it.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.Services.Protocols;
using System.Windows;
using Microsoft.Online.SharePoint.TenantManagement;
using Microsoft.SharePoint.Client;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.Importing.Migration;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Dockit.Importing.Model.IO;
using Pelvera.Dockit.Importing.Properties;
using Pelvera.Dockit.Importing.Remote;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.List;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Extensions;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.WPF.Controls;
using Pelvera.Windows.FileSystem;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Attribute = Pelvera.XPlica.Exporting.XPlicaListManagement12.Attribute;
using Field = Pelvera.SharePoint.Lists.ListField;
using File = Pelvera.SharePoint.Lists.RemoteFile;
using ProductGlobalSettings = Pelvera.DocKIT.ProductGlobalSettings;
using SPFile = Pelvera.SharePoint.Lists.RemoteFile;
using SPUser = Microsoft.SharePoint.Client.User;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Taskrunner class for task execution
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// File Import Process
        /// </summary>
        /// <param name="item">DestinationItemDetails</param>
        /// <returns>DestinationItemDetails</returns>
        private DestinationItemDetails FileImportProcess(DestinationItemDetails item)
        {
            // Returns the same item it received, with SUCCESS set from _result and Tracker set
            // from _activityData; FileUpdateProcess reads both back to choose between its success
            // and skip branches. _result starts false, so a path that never reaches an upload
            // reports failure.
            bool _result = false;
            string _shreDocVersion = string.Empty;
            string _destDocVersion = string.Empty;
            string _importComments = string.Empty;
            string _fileFullPath = string.Empty;

            VPList _curList = null;
            VPFile _curFile = null;
            File _destFile = null;
            ActivityLogData _activityData = null;
            DestinationItemDetails _curItem = null;
            // _fileStream is assigned by the using statement below and disposed when that block
            // ends, whichever upload path runs.
            FileStream _fileStream = null;


            try
            {
                #region Metadata Update
                try
                {
                    // _propertyBag is a TaskRunner field, so it is replaced with an empty
                    // dictionary for each file instead of carrying entries from the previous one.
                    _propertyBag = new Dictionary<string, string>();

                    _curItem = item;
                    object _remoteFile = _curItem.remoteObject;
                    _activityData = _curItem.Tracker;
                    _fileFullPath = _curItem.SourcePath;
                    _shreDocVersion = _curItem.DocumentVersion;

                    // DefaultFields is read by fixed position, in AssignDefaultFieldsValue's order
                    // (TaskRunner.FieldValueAssignment): 0 the content type (a destination file only where a producer
                    // puts one there), 7 the check-in comment.
                    _destFile = _curItem.DefaultFields[0].Value as File;
                    _destDocVersion = _curItem.DefaultFields[7].Value.ToString();
                    // remoteObject is expected to be a VPFile; with any other object the as cast
                    // yields null, _curFile.List throws, and the catch below only logs it.
                    _curFile = _remoteFile as VPFile;
                    _curList = _curFile.List;
                    // GetImportComments turns the check-in comment field into the comments passed
                    // to every upload call below; FileUpdateProcess derives its check-in comments
                    // from the same slot with the same false argument.
                    _importComments = GetImportComments(_destDocVersion, false);
                }
                catch (Exception exc)
                {
                    // A failure here is only logged; processing continues with whichever locals
                    // were assigned before the exception.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Pre update ",exc.Message});
                }

                #endregion

                #region Checked Out Document Cancellation
                try
                {
                    // Applies only to lists that force check-out on a server whose version family,
                    // compared as an integer, is SharePoint2010 or lower. ResetStatus precedes the
                    // status checks, the same order FileUpdateProcess uses before each of its
                    // status checks, and a file that is checked out but not checked-and-reserved
                    // is checked out through CheckOut before the upload.
                    if (_curList.IsForceCheckOutEnabled() && ((int)_curList.Ctx.ServerVersion.VersionFamily) <= (int)SPVersionFamily.SharePoint2010)
                    {
                        _curFile.ResetStatus();

                        if ((_curFile.IsSPCheckedOut()) && !_curFile.IsCheckedAndReserved())
                        {
                            CheckOut(_curFile);
                        }
                    }
                }
                catch (Exception exc)
                {
                    // Errors in this block are logged and do not stop the upload attempt below.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Document Cancellation ", _fileFullPath, exc.Message });
                }
                #endregion

                #region File Upload
                try
                {
                    // FileShare.ReadWrite lets other processes keep reading and writing the file
                    // while it is open here. If opening or reading fails with a sharing or lock
                    // violation, the IOException handler below counts the file as imported with no
                    // tracker instead of failing it.
                    using (_fileStream = LongPathReader.Open(_fileFullPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 0, System.IO.FileOptions.None))
                    {
                        // RequestType is compared by its integer value. Request types ordered
                        // below RemoteServer take this branch, whose uploads use the four-argument
                        // UploadFile overload and stage no system metadata; RemoteServer and
                        // anything ordered after it take the else branch.
                        if ((int)_curFile.Ctx.RequestManager.RequestType < (int)RequestType.RemoteServer)
                        {
                            #region Virtual Video Import
                            // The virtual video path is chosen only when all four conditions hold:
                            // a destination file is known, its content type ID starts with the
                            // fixed prefix (compared case-insensitively), the task is one of the
                            // four file import or re-import kinds, and the remote file has a
                            // non-empty embed code. Otherwise the else branch uploads the source
                            // file's own bytes.
                            if ((_destFile != null) && (_destFile.ContentType.StartsWith("0x0120D520009B5C0056C4244E1E40BC2E0E67475045", StringComparison.InvariantCultureIgnoreCase))
                                && (_taskType == TaskType.fileimport || _taskType == TaskType.filereimport 
                                     || _taskType == TaskType.dropofffileimport || _taskType == TaskType.dropofffilereimport)
                                && !String.IsNullOrEmpty(_curFile.GetVirualVideoEmbedCode()))
                            {
                                StringBuilder _xmlBody = null;
                                try
                                {
                                    _xmlBody = new StringBuilder();
                                    // The VirtualVideoXMLBody resource is used as a format
                                    // template, with the embed code as argument 0 and the
                                    // destination's VirtualVideoSource as argument 1. The uploaded
                                    // content is this generated XML, not the source file, even
                                    // though _fileStream is already open.
                                    _xmlBody.AppendFormat(Pelvera.Dockit.Importing.Properties.Resources.VirtualVideoXMLBody, _curFile.GetVirualVideoEmbedCode(), _destFile.VirtualVideoSource);

                                    using (MemoryStream _memoryStream = new MemoryStream())
                                    {
                                        using (StreamWriter _streamWriter = new System.IO.StreamWriter(_memoryStream))
                                        {
                                            _streamWriter.Write(_xmlBody.ToString());
                                            _streamWriter.Flush();
                                            // Flush pushes the written text into the memory
                                            // stream, and the rewind to position 0 lets UploadFile
                                            // read it from the start; without the rewind the
                                            // stream sits at its end and nothing is read. The
                                            // upload stays inside both using blocks because
                                            // disposing the StreamWriter also disposes the memory
                                            // stream.
                                            _memoryStream.Position = 0;
                                            _result = _curFile.UploadFile(_memoryStream, _importComments, false, true);
                                        }
                                    }
                                }
                                catch (Exception exc)
                                {
                                    // A failure here marks the item failed with the virtual video
                                    // metadata error code and is not rethrown, so the outer
                                    // IOException and Exception handlers do not see it.
                                    _result = false;
                                    _activityData.Result = (int)XPlicaErrorType.VirtualVideoMetaDataUpdateFailed;
                                    _activityData.Status = Resources.FileFailed;
                                    _activityData.Remarks = "Virtual Video Meta Data Update Failed. Exault Error Message: " + exc.Message;
                                }
                            }
                            else
                            #endregion
                            {
                                #region File Contents Update
                                // _isBuffered stays false if the buffering decision below throws,
                                // so the upload then goes ahead unbuffered.
                                bool _isBuffered=false;
                                try
                                {
                                    bool _bypassBuffering = false;
                                    if (_bufferingOption == TaskBufferingOptions.NotConfigured)
                                    {
                                        if ((_productglobalSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.Enabled))
                                        {
                                            _bypassBuffering = true;
                                        }
                                        else if ((_productglobalSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.Disabled))
                                        {
                                            _bypassBuffering = false;
                                        }
                                        else
                                        {
                                            _bypassBuffering = true;
                                        }
                                    }
                                    else
                                    {
                                        // With a task-level option, buffering is bypassed only
                                        // when the option is False and the tracked size exceeds
                                        // _bufferingMaxSize. For example, a size of 50 with a
                                        // limit of 20 and option False bypasses buffering, while
                                        // the same size with option True, or a size of 10 with
                                        // option False, stays buffered.
                                        _bypassBuffering = (_activityData.Size > _bufferingMaxSize) && _bufferingOption == TaskBufferingOptions.False;
                                    }
                                    _isBuffered = !_bypassBuffering;
                                }
                                catch (Exception exc)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Virtual Video Command Export", _fileFullPath, exc.Message });
                                }

                                try
                                {
                                    // Uploads the open source stream with the import comments,
                                    // passing false and the buffering flag positionally to the
                                    // four-argument overload used on this branch.
                                    _result = _curFile.UploadFile(_fileStream, _importComments, false, _isBuffered);
                                }
                                catch (Exception exc)
                                {
                                    // Content upload failures are recorded on the tracker as
                                    // FileContentUploadFailed, with the exception text as the
                                    // remark, and are not rethrown.
                                    _result = false;
                                    _activityData.Result = (int)XPlicaErrorType.FileContentUploadFailed;
                                    _activityData.Status = Resources.FileFailed;
                                    _activityData.Remarks = exc.Message;
                                }
                                #endregion
                            }
                        }
                        else
                        {
                            #region Virtual Video Import
                            // Same selection rule as the virtual video check on the other branch,
                            // but here the five-argument UploadFile overload is used.
                            if ((_destFile != null) && (_destFile.ContentType.StartsWith("0x0120D520009B5C0056C4244E1E40BC2E0E67475045", StringComparison.InvariantCultureIgnoreCase))
                                && (_taskType == TaskType.fileimport || _taskType == TaskType.filereimport
                                      || _taskType == TaskType.dropofffileimport || _taskType == TaskType.dropofffilereimport)
                                && !String.IsNullOrEmpty(_curFile.GetVirualVideoEmbedCode()))
                            {
                                StringBuilder _xmlBody = null;
                                try
                                {
                                    _xmlBody = new StringBuilder();
                                    _xmlBody.AppendFormat(Pelvera.Dockit.Importing.Properties.Resources.VirtualVideoXMLBody, _curFile.GetVirualVideoEmbedCode(), _destFile.VirtualVideoSource);

                                    using (MemoryStream _memoryStream = new MemoryStream())
                                    {
                                        using (StreamWriter _streamWriter = new System.IO.StreamWriter(_memoryStream))
                                        {
                                            _streamWriter.Write(_xmlBody.ToString());
                                            _streamWriter.Flush();
                                            _memoryStream.Position = 0;
                                            // The second argument is true, and the overwrite
                                            // argument is true only when the task's existing-file
                                            // option is Overwrite; any other option passes false.
                                            _result = _curFile.UploadFile(_memoryStream, true, false, (_fileOption == ExistingFileSettingsOptions.Overwrite), _importComments);   
                                        }
                                    }
                                }
                                catch (Exception exc)
                                {
                                    // Recorded as VirtualVideoUploadFailed, a different code from
                                    // the one used on the other branch, although the remark text
                                    // is the same.
                                    _result = false;
                                    _activityData.Result = (int)XPlicaErrorType.VirtualVideoUploadFailed;
                                    _activityData.Status = Resources.FileFailed;
                                    _activityData.Remarks = "Virtual Video Meta Data Update Failed. Exault Error Message: " +  exc.Message;
                                }
                            }
                            #endregion
                            else
                            {
                                try
                                {
                                    #region Metadata Update

                                    // DefaultFields positions 1 to 6 are read by fixed index: 1
                                    // approval status, 2 the created-by value, 3 created date, 4
                                    // modified date, 5 creator name, 6 editor name. For the two
                                    // dates the code treats Value as local time and ValueType as
                                    // UTC time, casting each to DateTime, so a slot holding
                                    // anything else throws into the catch that marks the metadata
                                    // update failed.
                                    SPContentApprovalStatusType _approvalStatus = (SPContentApprovalStatusType)item.DefaultFields[1].Value;
                                    string _createdBy = item.DefaultFields[2].Value.ToString();
                                    DateTime _createdDate = (DateTime)item.DefaultFields[3].Value;
                                    DateTime _utcCreatedDate = (DateTime)item.DefaultFields[3].ValueType;
                                    DateTime _modifiedDate = (DateTime)item.DefaultFields[4].Value;
                                    DateTime _utcModifiedDate = (DateTime)item.DefaultFields[4].ValueType;
                                    string _CreatedByName = item.DefaultFields[5].Value.ToString();
                                    string _ModifiedByName = item.DefaultFields[6].Value.ToString();
                                    bool _updateCheckOut = false;


                                    // _updateCheckOut stays false when there are no mapping
                                    // settings at all. It also stays false when the mapping has no
                                    // columns, every created/modified by and date option is None,
                                    // approval status is DoNotUpdate, and neither a document nor a
                                    // folder content type has a source. Because && binds tighter
                                    // than ||, a null _mappingSettings gives false whatever the
                                    // content type settings are. Any other combination means
                                    // metadata must be written, so the flag becomes true.
                                    if (_mappingSettings == null || (_mappingSettings.ColumnMapping.Columns.Count == 0 && _mappingSettings.MetadataSettings.FileCreatedByOptions == SystemUserUpdateOptions.None
                                                    && _mappingSettings.MetadataSettings.FileModifiedByOptions == SystemUserUpdateOptions.None
                                                    && _mappingSettings.MetadataSettings.FileCreatedDateOptions == SystemDateUpdateOptions.None
                                                    && _mappingSettings.MetadataSettings.FileModifiedDateOptions == SystemDateUpdateOptions.None
                                                    && _mappingSettings.MetadataSettings.FileContentApprovalStatus == ContentApprovalStatusOptions.DoNotUpdate)
                                                    && ((_taskSettings.DocumentContentType == null || String.IsNullOrEmpty(_taskSettings.DocumentContentType.Source))
                                                    && (_taskSettings.FolderContentType == null || String.IsNullOrEmpty(_taskSettings.FolderContentType.Source))))
                                    {
                                        _updateCheckOut = false;
                                    }
                                    else
                                    {
                                        _updateCheckOut = true;
                                    }

                                    // _isModifiedByUpdate becomes true only when an editor name
                                    // taken from the source is staged; it is passed to UploadFile
                                    // as its third argument.
                                    bool _isModifiedByUpdate = false;
                                    if (_updateCheckOut)
                                    {
                                        try
                                        {
                                            // Approval status and editor are staged here only when
                                            // there is no _x64updater or it reports that it cannot
                                            // update system metadata. Otherwise they are left to
                                            // PersistSystemData, which FileUpdateProcess calls
                                            // after check-in under a condition that includes
                                            // CanUpdateSystemMetadata.
                                            if (_x64updater == null || !_x64updater.CanUpdateSystemMetadata)
                                            {
                                                // With an approval mapping on a list where
                                                // IsVPListDespositionEnabled is true, the source
                                                // approval status and the DefaultFields slot 2 value
                                                // are staged. With that list state plus an external
                                                // data stream, a fixed resource keyword is staged
                                                // instead, and in every other case the author
                                                // keyword resource is staged. These checks read the
                                                // task's _list rather than the file's own list.
                                                if (_mappingSettings != null && _mappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotUpdate && _list.IsVPListDespositionEnabled())
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Approval_Status, _approvalStatus.ToString());
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Approval_Comment, _createdBy);
                                                }
                                                else if (_list.IsVPListDespositionEnabled() && _list.HasExternalDataStream())
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Approval_Status, Resources.MetadataSkipKeyLibraryDisposition);
                                                }
                                                else
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Approval_Status, Resources.MetadataSkipKeyAuthor);
                                                }

                                                // The editor comes from the source only when
                                                // ImportFileModifiedBy is set and the name is not
                                                // the system default option. Otherwise the running
                                                // user (_userName) is looked up by login name and
                                                // that ID is staged, so an editor value is staged on
                                                // both paths.
                                                if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedBy && _ModifiedByName != Resources.SystemDefaultOption)
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Editor, _ModifiedByName);
                                                    _isModifiedByUpdate = true;
                                                }
                                                else
                                                {
                                                    string _UpdatedModifiedBy = string.Empty;
                                                    string _defaultModifiedByUserID = _curList.Ctx.GetSPUserAndUpdateLDAPUser(_userName, UserIDQueryType.UserLoginName, ref _UpdatedModifiedBy);
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.doc_Editor, _defaultModifiedByUserID);
                                                }
                                            }

                                            // Dates prefer the UTC value. If it equals
                                            // DateTime.MinValue, the local value is used only when
                                            // it is later than MinValue and is tagged Local;
                                            // otherwise the UTC value is used and tagged Utc. If
                                            // both are MinValue, no created date is staged.
                                            // HandleDateTimeKind follows SetMetaDataIgnore for the
                                            // same key, so it acts on the value just staged.
                                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedDate)
                                            {
                                                if (_utcCreatedDate.CompareTo(DateTime.MinValue) == 0)
                                                {
                                                    if (_createdDate.CompareTo(DateTime.MinValue) > 0)
                                                    {
                                                        _curFile.SetMetaDataIgnore(MetadataSkipKeyword.File_x0020_Created_x0020_Date, _createdDate.ToString());
                                                        _curFile.HandleDateTimeKind(MetadataSkipKeyword.File_x0020_Created_x0020_Date, DateTimeKind.Local);
                                                    }
                                                }
                                                else
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.File_x0020_Created_x0020_Date, _utcCreatedDate.ToString());
                                                    _curFile.HandleDateTimeKind(MetadataSkipKeyword.File_x0020_Created_x0020_Date, DateTimeKind.Utc);
                                                }
                                            }

                                            // The modified date follows the same UTC-first rule as
                                            // the created date, under its own
                                            // ImportFileModifiedDate flag.
                                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedDate)
                                            {
                                                if (_utcModifiedDate.CompareTo(DateTime.MinValue) == 0)
                                                {
                                                    if (_modifiedDate.CompareTo(DateTime.MinValue) > 0)
                                                    {
                                                        _curFile.SetMetaDataIgnore(MetadataSkipKeyword.File_x0020_Modified_x0020_Date, _modifiedDate.ToString());
                                                        _curFile.HandleDateTimeKind(MetadataSkipKeyword.File_x0020_Modified_x0020_Date, DateTimeKind.Local);
                                                    }
                                                }
                                                else
                                                {
                                                    _curFile.SetMetaDataIgnore(MetadataSkipKeyword.File_x0020_Modified_x0020_Date, _utcModifiedDate.ToString());
                                                    _curFile.HandleDateTimeKind(MetadataSkipKeyword.File_x0020_Modified_x0020_Date, DateTimeKind.Utc);
                                                }
                                            }

                                            // The author is staged whenever _updateCheckOut is
                                            // true, using the source creator name when
                                            // ImportFileCreatedBy is set and the name is not the
                                            // system default, and otherwise the running user's ID
                                            // from the same login lookup. Unlike the editor block,
                                            // this runs whether or not _x64updater can update
                                            // system metadata.
                                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedBy && _CreatedByName != Resources.SystemDefaultOption)
                                            {
                                                _curFile.SetMetaDataIgnore(MetadataSkipKeyword.Author, _CreatedByName);
                                            }
                                            else
                                            {
                                                string _UpdatedCreatedBy = string.Empty;
                                                string _defaultCreatedByUserID = _curList.Ctx.GetSPUserAndUpdateLDAPUser(_userName, UserIDQueryType.UserLoginName, ref _UpdatedCreatedBy);
                                                _curFile.SetMetaDataIgnore(MetadataSkipKeyword.Author, _defaultCreatedByUserID);
                                            }
                                        }
                                        catch(Exception exc)
                                        {
                                            // A failure while staging metadata is only logged; the
                                            // upload below still runs with whatever was staged
                                            // before the exception.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[] { "System Metadata Setting.", exc.Message});
                                        }
                                    }

                                    #endregion

                                    // Destinations whose content type starts with the video MIME
                                    // type prefix go through UploadAndConvertFile, after
                                    // CaptureVideoSet when the file has a video setting. This path
                                    // passes no overwrite flag or import comments and skips the
                                    // forced check-in that follows for other files.
                                    if ((_destFile != null) && _destFile.ContentType.StartsWith(ProductDocumentMimeType.Video))
                                    {
                                        if (_curFile.HasVideoSetting())
                                        {
                                            CaptureVideoSet(_curFile); 
                                        }
                                        _result = _curFile.UploadAndConvertFile(_fileStream, false);
                                    }
                                    else
                                    {
                                        // The two timestamps written around the upload, formatted
                                        // as 12-hour hh:mm:ss:fff, bracket how long UploadFile
                                        // took in the file import log.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.FileImportLogFile, ErrorLogNames.FileImportRelatedMessge, DateTime.Now.ToString("hh:mm:ss:fff"));
                                   
                                        // The arguments are: whether system metadata was staged,
                                        // whether an editor was supplied, whether to overwrite an
                                        // existing file (true only for the Overwrite option), and
                                        // the import comments.
                                        _result = _curFile.UploadFile(_fileStream, _updateCheckOut,_isModifiedByUpdate, (_fileOption == ExistingFileSettingsOptions.Overwrite), _importComments);

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.FileImportLogFile, ErrorLogNames.FileUploadRelatedMessage, DateTime.Now.ToString("hh:mm:ss:fff"));

                                        #region File Checkout
                                        try
                                        {
                                            // When no metadata needed writing but the list forces
                                            // check-out, a successful upload is checked in here
                                            // with an empty comment. When _updateCheckOut is true
                                            // the file is not checked in here; the check-in passes
                                            // in FileUpdateProcess handle it if it is still
                                            // checked and reserved.
                                            if (!_updateCheckOut && _curList.IsForceCheckOutEnabled() && _result)
                                            {
                                                CheckIn(_curFile, "");
                                            }
                                        }
                                        catch (Exception exc)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.FileImportLogFile, ErrorLogNames.FileChecOutRelatedMessge, exc.Message);
                                        }

                                        #endregion 
                                    }
                                }
                                catch (Exception exc)
                                {
                                    // Any failure on this branch outside the logged sub-blocks,
                                    // such as a bad cast of a DefaultFields slot or a throwing
                                    // UploadFile, marks the item FileMetadataUpdateFailed.
                                    _result = false;
                                    _activityData.Result = (int)XPlicaErrorType.FileMetadataUpdateFailed;
                                    _activityData.Status = Resources.FileFailed;
                                    _activityData.Remarks = exc.Message;
                                }
                            }
                        }
                    }
                }
                catch (IOException ioEx)
                {
                    // A sharing or lock violation is not counted as a failure: _result becomes
                    // true, the file is counted as imported, and _activityData is nulled so the
                    // item goes back with no tracker. Any other I/O error marks the item
                    // FileUploadOperationFailed.
                    if (IsFileLocked(ioEx))
                    {
                        _result = true;
                        IncrementFileImported(_curItem.Index, _list.ServerRelativeUrl, _curItem.SourceSize);
                        _activityData = null;

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{  "File Upload Skipped, As it's being used by another process. " ,_fileFullPath, ioEx.Message });
                    }
                    else
                    {
                        _result = false;
                        _activityData.Result = (int)XPlicaErrorType.FileUploadOperationFailed;
                        _activityData.Remarks = ioEx.Message;
                        _activityData.Status = Resources.FileFailed;

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"File Upload Operation Faild ", _fileFullPath, ioEx.Message});
                    }
                }
                catch (Exception exc)
                {
                    // Non-I/O exceptions that escape the inner handlers, for example from the
                    // content-type or embed-code checks, are recorded with the same
                    // FileUploadOperationFailed code.
                    _result = false;
                    _activityData.Result = (int)XPlicaErrorType.FileUploadOperationFailed;
                    _activityData.Remarks = exc.Message;
                    _activityData.Status = Resources.FileFailed;
                    
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"File Upload Operation Faild ", _fileFullPath, exc.Message});
                }
            #endregion
            }//End of Try
            catch (Exception exc)
            {
                // The outer handler only logs; SUCCESS and Tracker are still written below with
                // whatever values they held when the exception occurred.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error,new object[]{ _fileFullPath, exc.Message});
            }

            // SUCCESS and Tracker are written back after both normal completion and a logged
            // exception, so the caller gets the item it passed in, carrying the outcome.
            _curItem.SUCCESS = _result;
            _curItem.Tracker = _activityData;

            return _curItem;
        }

        /// <summary>
        /// Method to determine if the exception is thrown as a result of an attempt to access a locked file.
        /// </summary>
        /// <param name="exception">exception to be checked</param>
        /// <returns>true if the exception is thrown as the result of an attempt to access a locked file; otherwise, false</returns>
        private static bool IsFileLocked(Exception exception)
        {
                // The HRESULT's low 16 bits hold the Win32 error code: (1 << 16) - 1 is 0xFFFF, so
                // an HRESULT of 0x80070020 masks to 0x0020. The masked code is compared with the
                // two violation constants, and any other code returns false.
                int errorCode = Marshal.GetHRForException(exception) & ((1 << 16) - 1);
                return errorCode == ERROR_SHARING_VIOLATION || errorCode == ERROR_LOCK_VIOLATION;
        }

        /// <summary>
        /// Capture Video Set
        /// </summary>
        /// <param name="file">SPFile</param>
        private void CaptureVideoSet(VPFile file)
        {
            try
            {
                // Runs only for large lists or lists with an external data stream; for other lists
                // nothing is captured. Encoding is enabled unless the list has an external data
                // stream, so a large list without one captures with encoding, and any list with
                // one captures without it.
                if (file.List.IsLargeList() || file.List.HasExternalDataStream())
                {
                    bool _enableEncoding = true;
                    string _processMessage = string.Empty;

                    if (file.List.HasExternalDataStream())
                    {
                        _enableEncoding = false;
                    }

                    // The document set URL is the file's server-relative URL cut at the last dot,
                    // so /lib/clip.mp4 becomes /lib/clip. A URL with no dot makes LastIndexOf
                    // return -1, Substring throws, and the catch below only logs.
                    _x64updater.CaptureDocumentSetVersion(file.List, file.List.Web, file.ServerRelativeUrl.Substring(0, file.ServerRelativeUrl.LastIndexOf('.')), _enableEncoding, string.Empty, ref _processMessage);
                }
            }
            catch (Exception exc)
            {
                // Failures are logged under the capture distribution log name and do not reach
                // FileImportProcess, which goes on to UploadAndConvertFile.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.CaptureDistributionLogName, new object[]{"PostSPVideoSetProcess", file.SPFileRelativeFullName, exc.Message});
            }
        }

        /// <summary>
        /// File update process
        /// </summary>
        /// <param name="item">DestinationItemDetails</param>
        private void FileUpdateProcess(DestinationItemDetails item)
        {
            // Post-upload stage for one item, driven by SUCCESS from FileImportProcess. On success
            // it reapplies metadata, checks the file in, assigns permissions, persists system
            // data, checks in again, counts the file and sets the export result. On failure it
            // classifies the tracker's remarks into a result code and counts an error. The tracker
            // is then recorded through TrackProcess and, for successful drop-off library files,
            // the file is routed and moved.
            bool _result       = false;
            int _curProgress   = 0;
            int _curActivityResult = 0;
            double _totalSize  = 0;
            double _prodSize   = 0;
            string _importComments = string.Empty;
            string _srcFilePath    = string.Empty;
            string _curActivityRemarks = string.Empty;
            string _curActivityInfo = string.Empty;
            
            VPFile _curFile = null;
            VPList _curList = null;
            ActivityLogData _activityData = null;
            DestinationItemDetails _curItem = null;

            try
            {
                _curItem = item;
                _srcFilePath = _curItem.SourcePath;
                object _remoteFile = _curItem.remoteObject;
                _totalSize = _curItem.SourceSize;
                _curFile = _remoteFile as VPFile;
                _curList = _curFile.List;
                _activityData = _curItem.Tracker;
                _curProgress = _curItem.Index;
                // Remarks and Result are captured before any step changes them. The skip branch
                // classifies these original values, while the success branch overwrites
                // _curActivityRemarks with check-in results.
                _curActivityRemarks = _activityData.Remarks;
                _curActivityResult = _activityData.Result;
                _result = _curItem.SUCCESS;
                // Index 7 feeds the import comments and index 0 the destination file, the same
                // fixed DefaultFields positions FileImportProcess reads.
                _importComments = GetImportComments(_curItem.DefaultFields[7].Value.ToString(),false);
               
                File _destinationFile = _curItem.DefaultFields[0].Value as File;

                if (_result)
                {
                    #region update Columns

                    try
                    {
                        // Request types ordered at or after RemoteServer only refresh the video
                        // list item, and only for video content types. The other request types
                        // stage each key of GetDefaultMetadataList through SetMetaDataIgnore and
                        // then call RebuildItemFromCollectedData.
                        if ((int)_curList.Ctx.RequestManager.RequestType >= (int)RequestType.RemoteServer)
                        {
                            if ((_destinationFile != null) && (_destinationFile.ContentType.StartsWith(ProductDocumentMimeType.Video)))
                            {
                                _curFile.UpdateVideoListItem();
                            }
                        }
                        else
                        {
                            
                            NameValueCollection _metadataList = _curFile.GetDefaultMetadataList();
                           
                            try
                            {
                                _curFile.ResetStatus();
                               
                                #region CheckOut
                                // A file that is checked out but not checked-and-reserved is
                                // checked out through CheckOut before the keys are staged,
                                // matching the check FileImportProcess makes before upload.
                                if (_curFile.IsSPCheckedOut() && _curFile.IsCheckedAndReserved() == false)
                                {
                                    CheckOut(_curFile);
                                }
                                #endregion CheckOut

                                // Every key of the default metadata collection is staged first,
                                // and RebuildItemFromCollectedData is called once after the loop;
                                // with an empty collection it is still called with nothing staged.
                                foreach (string _key in _metadataList.AllKeys)
                                {
                                    _curFile.SetMetaDataIgnore(_key, _metadataList[_key]);
                                }

                                _curFile.RebuildItemFromCollectedData();
                            }
                            catch(Exception exc)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Checked-Out File - Metadata Update.", _srcFilePath ,exc.Message});
                                // The error is appended to any existing remark on its own line
                                // rather than replacing it, and _overallErrors counts it even
                                // though the item goes on through check-in.
                                if (String.IsNullOrEmpty(_activityData.Remarks))
                                {
                                    _activityData.Remarks = exc.Message;
                                }
                                else
                                {
                                    _activityData.Remarks = _activityData.Remarks + Environment.NewLine + exc.Message;
                                }
                                _overallErrors++;                            
                            }
                        }

                        #region CheckIn

                        _curFile.ResetStatus();

                        // First check-in, for non-video destinations that are checked and
                        // reserved. Remote-server request types check in and discard the returned
                        // remark, forced check-out lists keep CheckIn's remark, and others use
                        // OverwriteCheckIn. A null destination file skips this step.
                        if ((_destinationFile != null) && !_destinationFile.ContentType.StartsWith(ProductDocumentMimeType.Video) && _curFile.IsCheckedAndReserved())
                        {
                            if ((int)_curList.Ctx.RequestManager.RequestType >= (int)RequestType.RemoteServer)
                            {
                                CheckIn(_curFile, _importComments);
                            }
                            else if (_curList.IsForceCheckOutEnabled())
                            {
                                _curActivityRemarks = CheckIn(_curFile, _importComments);
                            }
                            else
                            {
                                _curActivityRemarks = OverwriteCheckIn(_curFile, _importComments);
                            }
                        }

                        #endregion CheckIn

                        #region Permissions

                        try
                        {
                            // Permissions are assigned only with the AssignFromMapping option on a
                            // server family ordered after SharePoint2007. If the running user
                            // lacks permission, a message naming _userName is appended to Info
                            // instead; assignment results are appended only when non-empty.
                            if (_ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)_curFile.Ctx.ServerVersion.VersionFamily > (int)SPVersionFamily.SharePoint2007)
                            {
                                if (_hasUserHavePermission)
                                {
                                    _curActivityInfo = GetRightsAndAssignRoles(_curFile, _activityData.SourcePath, item.IsEntry);
                                    if (!String.IsNullOrEmpty(_curActivityInfo))
                                    {
                                        _activityData.Info = AppendActionString(_activityData.Info, _curActivityInfo);
                                    }
                                }
                                else
                                {
                                    _activityData.Info = AppendActionString(_activityData.Info, Resources.UserNotHavePermission + _userName + Resources.UserNotHavePermission2);
                                }
                            }
                        }
                        catch (Exception exc)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Undoing checked-out documents.", exc.Message});
                        }

                        #endregion Permissions

                        #region CheckIn

                        try
                        {
                            // Second check-in pass, for a file still checked and reserved after
                            // permissions. With version suppression, OverwriteCheckIn is tried
                            // first, and a non-empty remark triggers a fallback to CheckIn;
                            // otherwise CheckIn runs directly. The same pass is repeated after
                            // PersistSystemData.
                            _curFile.ResetStatus();

                            if (_curFile.IsCheckedAndReserved())
                            {
                                if (_versionSuppressRequired)
                                {
                                    _curActivityRemarks = OverwriteCheckIn(_curFile,_importComments);                                    
                                    if (_curActivityRemarks != string.Empty)
                                    {
                                        _curActivityRemarks = CheckIn(_curFile, _importComments);
                                    }
                                }
                                else
                                {
                                    _curActivityRemarks = CheckIn(_curFile, _importComments);
                                }
                            }                            
                        }
                        catch (Exception exc)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Checkedout file still in checkedout status.", exc.Message});
                        }

                        #endregion CheckIn
                        
                        
                        #region System Metadata Setting

                        // System data is persisted when any of these holds: the task list is on
                        // SharePoint2007; _x64updater can update system metadata and the mapping
                        // imports the editor or changes approval status; permissions come from
                        // mapping; or the task list forces check-out on SharePoint2010. These
                        // checks read the task's _list, while the write targets the file's own
                        // list.
                        if (_list.Ctx.ServerVersion.VersionFamily == SPVersionFamily.SharePoint2007
                            || (_x64updater != null && _x64updater.CanUpdateSystemMetadata
                                && _mappingSettings != null && (_mappingSettings.MetadataSettings.ImportFileModifiedBy || _mappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotUpdate))
                            || (_ntfsMappingOption == NTFSMappingOptions.AssignFromMapping
                                || (_list.IsForceCheckOutEnabled() && _list.Ctx.ServerVersion.VersionFamily == SPVersionFamily.SharePoint2010)))
                        {
                            PersistSystemData(_curList, _curFile, _curItem.DefaultFields);
                        }

                        #endregion System Metadata Setting
                    }
                    catch (Exception exc)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"System Data Setting.", exc.Message});
                    }
                    #endregion

                    #region CheckIn
                    try
                    {
                        // Final check-in pass after PersistSystemData, identical to the previous
                        // one. It sits outside the update-columns try, so it is still attempted
                        // when that block failed.
                        _curFile.ResetStatus();

                        if (_curFile.IsCheckedAndReserved())
                        {
                            if (_versionSuppressRequired)
                            {
                                _curActivityRemarks = OverwriteCheckIn(_curFile, _importComments);
                                if (_curActivityRemarks != string.Empty)
                                {
                                    _curActivityRemarks = CheckIn(_curFile, _importComments);
                                }
                            }
                            else
                            {
                                _curActivityRemarks = CheckIn(_curFile, _importComments);
                            }
                        }
                    }
                    catch (Exception exc)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Checkedout file still in checkedout status.", exc.Message});
                    }
                    #endregion

                    #region Insert Log File Name
                    try
                    {
                        // The imported item is recorded in the task history, the progress counter
                        // advances using the item's Index and size, and the UI is refreshed.
                        // Statistics use the size scaled by 1024, so a size of 2.5 is reported as
                        // 2560 with a count of 1. A statistics failure is logged without undoing
                        // the counters already updated.
                        AddImportedItems(_curFile.SPFileRelativeFullName, _srcFilePath, _activityData.ActivtyDate, _taskHistoryPath);
                        IncrementFileImported(_curProgress, _curList.ServerRelativeUrl, _totalSize);
                        UpdateRunnerUI(Resources.Migrating, 0, UIUpdateState.Migration);
                        try
                        {
                            _prodSize = _totalSize * 1024;
                            ProductStatisticsManager.IncrementFileCount(_taskName, _taskType, _prodSize, 1d, _createdOn);
                            ProductStatisticsManager.Save();

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"transfering migration", ex.Message });
                        }
                    }
                    catch (Exception exc)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"transfering migration", exc.Message });
                    }
                    #endregion update tracker
                    
                    #region Final Status

                    // Version, size and destination are read from the file as it stands after the
                    // check-in passes.
                    _activityData.Version = _curFile.GetVersionAvailable().ToString();
                    _activityData.Size = _totalSize;
                    _activityData.DestinationPath = _curFile.SPFileRelativeFullName;

                    // The export result reflects the task-wide state when this file finishes:
                    // CouldntContinue takes precedence over a soft cancel, and Complete is set
                    // only when neither applies. _exportResult is a TaskRunner field, so each
                    // file's call overwrites the previous value.
                    if (CanContinueExport == false)
                    {
                        _exportResult = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskSoftCancelSignaled)
                    {
                        _exportResult = ExportResult.InCompleteByCancellation;
                    }
                    else
                    {
                        _exportResult = ExportResult.Complete;
                    }
                    #endregion Final Status
                }
                else
                {
                    #region file Skip
                                        
                    // The item failed in FileImportProcess, so it is reported with a cross-mark
                    // version, size 0 and cleared Info, then classified by its original remark. A
                    // remark starting with the licensing fault text gets that result code; one
                    // equal to ExportNotAllowed gets FileCheckInSkipped, with the list's check-in
                    // comment appended when there is one.
                    _activityData.Version = Resources.CrossMark;
                    _activityData.Size = 0;
                    _activityData.Info = "";

                    if (_curActivityRemarks.StartsWith(Resources.DestinationSharepointLicensingFault))
                    {
                        _activityData.Result = (int)XPlicaErrorType.DestinationSharepointLicensingFault;
                        _activityData.Remarks = _curActivityRemarks;
                        _activityData.Status  = Resources.FileFailed;
                    }
                    else if (_curActivityRemarks.Equals(Resources.ExportNotAllowed))
                    {
                        string _toSkipRemark = _curList.GetItemCheckInComment();
                        _activityData.Result = (int)XPlicaErrorType.FileCheckInSkipped;
                        if (!String.IsNullOrEmpty(_toSkipRemark))
                        {
                            _activityData.Remarks = _curActivityRemarks + Resources.FileCheckInSkippedBy + _toSkipRemark;
                        }
                        else
                        {
                            _activityData.Remarks = _curActivityRemarks;
                        }
                    }
                    else
                    {
                        // Otherwise the original remark and result code are kept, with a result of
                        // 0 mapped to Unknown, and a reimport task labels the item as reimported
                        // instead of failed.
                        _activityData.Remarks = _curActivityRemarks;
                        if (_curActivityResult == 0)
                        {
                            _activityData.Result = (int)XPlicaErrorType.Unknown;
                        }
                        else
                        {
                            _activityData.Result = _curActivityResult;
                        }
                        if (_isTaskReimport)
                        {
                            _activityData.Status = Resources.FileReImported;
                        }
                        else
                        {
                            _activityData.Status = Resources.FileFailed;
                        }
                    }
                    // The error counter advances on every skip, whatever the classification.
                    IncrementFileError(_curProgress, _curList.ServerRelativeUrl, _totalSize);

                    #endregion

                }
            }
            catch (Exception e)
            {
                // An exception anywhere in the main block is only logged; a tracker that was
                // already read is still recorded below.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{_curFile.SPFileRelativeFullName, e.Message});
            }

            // TrackProcess runs after either branch and after a logged exception; an item whose
            // Tracker was null, as after a locked-file skip in FileImportProcess, is not recorded.
            if (_activityData != null)
            {
                TrackProcess(_activityData);
            }

            UpdateRunnerUI(Resources.Migrating, 0, UIUpdateState.Migration);
          
            #region Move File

            try
            {
                // Routing runs only for a successful item in a drop-off library. The file is moved
                // or deleted only when DropOffLibraryImportProcess returns true, so failed routing
                // leaves the dropped file where it is.
                if (_result && _curList != null && _curList.IsDropOffLibrary() && _curFile != null)
                {
                    if (DropOffLibraryImportProcess(_curFile, _srcFilePath))
                    {
                        _curFile.MoveOrDeleteFile();
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.Error, new object[]{"Drop-off Library Post Process", exc.Message});
            }
            #endregion
        }

        /// <summary>
        /// Drop Off Library Import Process
        /// </summary>
        /// <param name="sourceFile">VPFile</param>
        /// <param name="absoluteSourceFilePath">string</param>
        /// <returns>bool</returns>
        private bool DropOffLibraryImportProcess(VPFile sourceFile, string absoluteSourceFilePath)
        {
            // Routes a file that landed in a drop-off library. _x64updater resolves the final
            // folder URL, the folder is fetched, a file of the same name is obtained or created
            // there with the source file's default metadata, and DropOffLibraryFileImportProcess
            // imports the local source into it. It returns false whenever no target folder URL or
            // target file results.
            bool _resutl = false;
            string _targetFolderUrl = string.Empty;
            string _sourceFileName = string.Empty;
            string _targetFileUrl = string.Empty;
            VPFile _targetFile = null;
            
            try
            {
                string _targetRelativePath = sourceFile.SPFileRelativeFullName;
                // The name is everything after the last backslash: for "Drop Off\report.docx" it
                // is "report.docx". With no backslash, LastIndexOf returns -1, +1 yields 0, and
                // the whole path is kept.
                _sourceFileName = _targetRelativePath.Substring(_targetRelativePath.LastIndexOf("\\") + 1);
                _targetFolderUrl = _x64updater.GetFinalRoutingDestinationFolderUrl(_list.Ctx.ServerRelativeUrl, sourceFile.SPFileRelativeFullName);
                
                // An empty folder URL means there is no routing target: it is logged, a process
                // message is appended to _actionStatus, and the method later returns false because
                // _targetFile stays null.
                if (!String.IsNullOrEmpty(_targetFolderUrl))
                {
                    VPList _targetFolder = _list.Ctx.GetFolder(_targetFolderUrl);
                    if (_targetFolder != null)
                    {
                        _targetFileUrl = _targetFolder.DestinationURL + "\\" + _sourceFileName;
                        _targetFile = _targetFolder.GetOrCreateFile(_sourceFileName, _targetFileUrl, true);
                        // The task's date and time formats are set on the folder object just
                        // before UpdateListItem copies the source file's default metadata to the
                        // target.
                        _targetFolder.NotifyDateCustomFormat = _dateFormat;
                        _targetFolder.NotifyTimeCustomFormat = _timeFormat;
                        _targetFile.UpdateListItem(sourceFile.GetDefaultMetadataList());
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.DropOffLibraryName, new object[]{" Target Folder Not Available Or Throwing CallStack Exception Due To Event Receiver And Delegate Control ", sourceFile.SPFileRelativeFullName});
                    _actionStatus += Resources.ProcessMsg2 + Environment.NewLine;
                }
            }
            catch (Exception exc)
            {
                _resutl = false;
                // Clearing _targetFolderUrl on failure makes the next block return false even if
                // _targetFile was already obtained.
                _targetFolderUrl = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.DropOffLibraryName, exc.Message);
            }
            try
            {
                if (_targetFile != null && !String.IsNullOrEmpty(_targetFolderUrl))
                {
                    // Only this call can make the method return true; an exception from it is
                    // logged and the method returns false.
                    _resutl = DropOffLibraryFileImportProcess(absoluteSourceFilePath, _targetFile);
                }
                else
                {
                    return false;
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogLocationFiles.General, ErrorLogNames.DropOffLibraryName, 
                    new object[]{" Target Folder Not Available Or Throwing CallStack Exception Due To Event Receiver And Delegate Control ", sourceFile.SPFileRelativeFullName, exc.Message});
                return false;
            }
            // _resutl is true only after a successful routed import, so the caller then moves
            // or deletes the dropped file.
            return _resutl;
        }
    }
}
