/*
 * Copies one source document, or one version of a file, into a destination folder during a
 * migration run and records the outcome in the runner's shared action fields. WriteFile first
 * checks reimport or redo activity rows to decide whether to skip the item or delete its existing
 * destination. It then copies the source metadata into instance fields and opens either a content
 * stream or an HTTP response, retrying over HTTP if the first attempt throws. Next it resolves the
 * destination name, applies the existing-file option to decide whether to write, and imports
 * through a check-out path, a library path or an attachment path. For the latest version it
 * collects alert, workflow, web-part and permission work, flushes buffered version details through
 * TrackImportProcess and checks files in; the stream and response are closed in the finally block.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;

using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;

using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;

using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using static Pelvera.XPlica.Exporting.Model.WebParts;
using Pelvera.XPlica.Exporting.Properties;

using Pelvera.XPlica.Exporting.XPlicaGlobalListManagement;
using Pelvera.XPlica.Exporting.XPlicaListServiceManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaGlobalUsersManagement;
using Pelvera.XPlica.Exporting.XPlicaGlobalManagement13;
using Pelvera.XPlica.Exporting.XPlicaListManagement10;
using Pelvera.XPlica.Exporting.XPlicaListManagement13;
using Pelvera.XPlica.Exporting.XPlicaPermissionManagement15;
using Pelvera.XPlica.Exporting.XPlicaWorkflowManagement;
using Pelvera.XPlica.Exporting.XPlicaWebManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region File Import

		/// <summary>
		/// Returns true when the file was written or was skipped as already migrated on reimport.
		/// Returns false when an existing destination is not older than the source, or when an
		/// exception was caught. Callers read the details from the _action* fields set here.
		/// sourceFile is matched as ISPFile for a whole document or as IListItemFile for one
		/// version of a file.
		/// </summary>
		private bool WriteFile(ISPFolder destinationFolder, object sourceFile, Hashtable properties)
		{
			// Both eligibility flags are reset on every call. A matching activity row below can
			// clear export (reimport) or request deletion of the existing destination (redo).
			_isElligleForFileExport = true;
			_isElligleForFileDelete = false;

			// Only the outer catch sets this to false. The early returns bypass it and return
			// their own value directly.
			bool returnValue = true;

			Stream headerVersionStream = null;

			HttpWebResponse responseHttps = null;

			string sourceFileName = string.Empty;
			string sourceFileURL = string.Empty;

			bool isRespStream = false;

			// _itemStatus is a per-call buffer. When it holds text further down, it is turned into
			// an ActionVersionDetails entry.
			_itemStatus = string.Empty;
			_itemResult = 0;

			ISPFile spDocumentFile = null;
			IListItemFile spListItemFile = null;

			bool isversionEnabled = true;
			bool checkoutRequired = false;
			bool isPageWebPartFile = false;
			bool isDestinationVersionDifferent = false;
			bool isDestinationVersionDifferentCurrentCall = false;

			string versionFrom = string.Empty;
			string versionBaseType = string.Empty;

			try
			{
				if (sourceFile != null)
				{
					// Neither source branch below assigns these UTC times, so they reach the
					// web-part details as DateTime.MinValue unless another method sets them.
					_fileTimeLastModifiedUtc = DateTime.MinValue;
					_fileTimeCreatedUtc = DateTime.MinValue;

					// The source is matched by the interface it implements. Any other type falls
					// through to the last branch with no stream.
					if (sourceFile is ISPFile)
					{
						spDocumentFile = sourceFile as ISPFile;

						// On reimport or redo, the activity log is searched for this file's URL
						// under the current source index. A row counts only when both its URL and
						// its object type match.
						if (_isTaskReimport || _isRedo)
						{
							DataRow[] rows = _taskSettings.GetReimportActivityRow(spDocumentFile.URL, _sourceIndex.ToString(), ComponentConstants.FileRecord);
							if (rows != null && rows.Length > 0)
							{
								DataRow row = rows[0];

								if (row[DataConstant.Url].ToString() == spDocumentFile.URL && row[DataConstant.ObjectType].ToString() == ComponentConstants.FileRecord)
								{
									// A match on reimport means the file was already migrated, so
									// it is not exported again. A match on redo marks the existing
									// destination for deletion so it can be written fresh.
									if (_isTaskReimport)
									{
										_isElligleForFileExport = false;
									}
									if (_isRedo)
									{
										_isElligleForFileDelete = true;
									}
								}
							}
						}

						// Returning true here keeps a skipped reimport from being counted as a
						// failure, and no stream is opened.
						if (!_isElligleForFileExport && _isTaskReimport) return true;

						versionFrom = GetLastMigratedVersion(spDocumentFile.URL);
						sourceFileName = spDocumentFile.Name;
						sourceFileURL = spDocumentFile.URL;
						_actionName = ComponentConstants.MigrateLibFileVersion;
						_actionSourceFileVersion = spDocumentFile.Version.ToString();
						// A version is major when its minor part is zero. For example, 3.0 is
						// major and 3.2 is minor.
						_isMajorVersion = spDocumentFile.Version.Minor == 0;
						// Publishing is needed only for a major version going to a destination
						// with minor versions, unless both lists use moderation. For example, a
						// destination with minor versions and moderation and a source without
						// moderation gives true for 2.0 and false for 2.1.
						_isFilePublishNeeded = (_destinationList.EnableMinorVersions && (!_destinationList.EnableModeration || !_sourceList.EnableModeration) && _isMajorVersion);
						// _fileSize holds kilobytes from GetSizeFromBytesToKB, and the exact byte
						// count is kept alongside it.
						_fileSize = GetSizeFromBytesToKB(spDocumentFile.Size);
						_fileSizeInBytes = spDocumentFile.Size;
						_fileCheckInComment = spDocumentFile.CheckInComment;
						_fileTimeCreated = spDocumentFile.TimeCreated;
						_fileTimeLastModified = spDocumentFile.TimeLastModified;
						_fileCreatedBy = spDocumentFile.CreatedBy;
						_fileModifiedBy = spDocumentFile.ModifiedBy;
						_sourceFileCreatedById = spDocumentFile.CreatedById;
						_SourceFileModifiedById = spDocumentFile.ModifiedById;
						_fileContentType = spDocumentFile.ContentType;
						_fileApprovalStatus = spDocumentFile.ApprovalStatus;
						_fileApproverComments = spDocumentFile.ApproverComments;
						_propertiesTable = spDocumentFile.Properties;
						// isversionEnabled chooses how the content is fetched: true opens a stream
						// through ReadFile, and false takes an HTTP response. It is true when the
						// size is at most 1 KB, when the parent list is the source web's style
						// library, or when the list's base template is 116. Every larger file in
						// other lists goes through the response path.
						isversionEnabled = (!(_fileSize > 1) || (string.Equals(spDocumentFile.ParentList.ID.ToString(), _sourceWeb.StyleLibraryID, StringComparison.InvariantCultureIgnoreCase)) || (spDocumentFile.ParentList.BaseTemplate == 116));
						this.UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

						checkoutRequired = spDocumentFile.IsCheckOutRequired;

						try
						{
							// The source version family picks the read call. Family 2 or above
							// uses the default ReadFile and logs which path was chosen. Lower
							// families read over SPDAV without logging.
							if ((int)_sourceList.ParentWeb.Version.VersionFamily >= 2)
							{
								if (isversionEnabled)
								{
									headerVersionStream = spDocumentFile.ReadFile();
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, ElligibilityForExport, new object[2] { ExportFileMessage, spDocumentFile.AbsoluteURL });
								}
								else
								{
									responseHttps = spDocumentFile.GetFileResponse();
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, ElligibilityForExport, new object[2] { ZeroKBExportMessage, spDocumentFile.AbsoluteURL });
								}
							}
							else
							{
								if (isversionEnabled)
								{
									headerVersionStream = spDocumentFile.ReadFile(ComponentConstants.FileReadOption, ApplicationProtocolLayerType.SPDAV);
								}
								else
								{
									responseHttps = spDocumentFile.GetFileResponse();
								}
							}
						}
						catch (Exception ex)
						{
							// A failure to open the content is not fatal here. isRespStream
							// triggers a second attempt over HTTP once the source branches are
							// done.
							isRespStream = true;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, FileStreamExceptionMessage, ex.Message);
						}
					}
					else if (sourceFile is IListItemFile)
					{
						spListItemFile = sourceFile as IListItemFile;

						if (_isTaskReimport)
						{
							// For versions only reimport is checked, and a redo has no effect at
							// this point. The lookup passes the version string where the document
							// branch passes the record type. The row must also match on
							// FileRecordID, so each version is skipped on its own.
							DataRow[] rows = _taskSettings.GetReimportActivityRow(spListItemFile.ParentFile.URL, _sourceIndex.ToString(), spListItemFile.Version.ToString());
							if (rows.Length > 0)
							{
								DataRow row = rows[0];

								if (row[DataConstant.Url].ToString() == spListItemFile.ParentFile.URL && row[DataConstant.ObjectType].ToString() == ComponentConstants.FileRecord && row[DataConstant.FileRecordID].ToString() == spListItemFile.Version.ToString())
								{
									_isElligleForFileExport = false;
								}
							}
						}

						if (!_isElligleForFileExport && _isTaskReimport) return true;

						sourceFileName = spListItemFile.ParentFile.Name;
						sourceFileURL = spListItemFile.ParentFile.URL;
						versionFrom = GetLastMigratedVersion(sourceFileURL);
						// The version number is appended to the action name, followed by a closing
						// parenthesis.
						_actionName = ComponentConstants.MigrateLibFileVersion + spListItemFile.Version.ToString() + ")";
						_actionSourceFileVersion = spListItemFile.Version.ToString();
						_isMajorVersion = spListItemFile.Version.Minor == 0;
						_isFilePublishNeeded = (_destinationList.EnableMinorVersions && (!_destinationList.EnableModeration || !_sourceList.EnableModeration) && _isMajorVersion);
						_fileSize = GetSizeFromBytesToKB(spListItemFile.Size);
						_fileSizeInBytes = spListItemFile.Size;
						_fileCheckInComment = spListItemFile.CheckInComment;
						// Creation time and author come from the parent file. Modification time,
						// editor, size and check-in comment come from this version.
						_fileTimeCreated = spListItemFile.ParentFile.TimeCreated;
						_fileTimeLastModified = spListItemFile.TimeLastModified;
						_fileCreatedBy = spListItemFile.ParentFile.CreatedBy;
						_fileModifiedBy = spListItemFile.ModifiedBy;
						_propertiesTable = spListItemFile.Properties;
						_sourceFileCreatedById = spListItemFile.ParentFile.CreatedById;
						int tmpVal;
						string sourceFileModifiedById = string.Empty;
						checkoutRequired = spListItemFile.IsCheckOutRequired;

						// CreatedById may hold a user name instead of a number. A non-numeric
						// value is resolved through the source web's GetUserID by user name, and a
						// numeric value such as 42 is stored as is. Either way the result goes
						// into _SourceFileModifiedById.
						if (!int.TryParse(spListItemFile.CreatedById, out tmpVal))
						{
							_SourceFileModifiedById = _sourceList.ParentWeb.GetUserID(spListItemFile.CreatedById, UserIDQueryType.UserName, ref sourceFileModifiedById);
						}
						else
						{
							_SourceFileModifiedById = spListItemFile.CreatedById;
						}
						_fileContentType = spListItemFile.ContentType;
						_fileApprovalStatus = spListItemFile.ApprovalStatus;
						_fileApproverComments = spListItemFile.ApproverComments;
						isversionEnabled = (!(_fileSize > 1) || (string.Equals(spListItemFile.ParentFile.ParentList.ID.ToString(), _sourceWeb.StyleLibraryID, StringComparison.InvariantCultureIgnoreCase)) || (spListItemFile.ParentFile.ParentList.BaseTemplate == 116));
						this.UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
						try
						{
							// Version content follows the same size rule as documents, but has no
							// split by version family.
							if (isversionEnabled)
							{
								headerVersionStream = spListItemFile.ReadFile();
							}
							else
							{
								responseHttps = spListItemFile.GetFileResponse();
							}
						}
						catch (Exception ex)
						{
							isRespStream = true;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, ListItemAttachmentExceptionMessage, ex.Message);
						}
					}
					else
					{
						// An unrecognised source type leaves every reference and stream null.
						// Later steps then see no content and take the null-stream paths.
						headerVersionStream = null;
					}
				}

				// This is the fallback after a failed open: the content is read again over plain
				// HTTP, and a log entry is written only when a stream was obtained. If this call
				// throws too, the outer catch records the error.
				if (isRespStream)
				{
					if (spDocumentFile != null)
					{
						headerVersionStream = spDocumentFile.ReadFile(ComponentConstants.FileReadOption, ApplicationProtocolLayerType.HTTP);
					}
					else if (spListItemFile != null)
					{
						headerVersionStream = spListItemFile.ReadFile(ApplicationProtocolLayerType.HTTP);
					}

					if (headerVersionStream != null)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, FileStreamExceptionMessage, FileStreamInFallBackMessage);
					}
				}

				// Writing is the default. Only the existing-file options below can switch it off.
				isDestinationVersionDifferent = true;

				// RetrieveNewNameForFile fills _globalFileName. An empty value means the upload
				// name is derived from the source name, and otherwise the stored name is reused so
				// that every version lands on one file.
				this.RetrieveNewNameForFile(sourceFileURL);

				if (_globalFileName == string.Empty)
				{
					sourceFileName = GetUploadFileName(sourceFileName);
				}
				else
				{
					sourceFileName = _globalFileName;
				}

				bool newDestinationFile = true;

				// GetFile receives the name and the server-relative path folder/name. The returned
				// object may stand for a file that does not exist yet, which is why Exists is
				// tested below.
				ISPFile destinationFile = _destinationList.GetFile(sourceFileName, $"{ destinationFolder.ServerRelativeURL }{ComponentConstants.Slash}{ sourceFileName }", newDestinationFile);
				_actionDestinationItemName = sourceFileName;
				// On redo the existing destination is deleted first. If the delete fails, an error
				// entry is recorded, but the method still carries on against the existing file.
				if (_isElligleForFileDelete && destinationFile.Exists)
				{
					if (destinationFile.Delete())
					{
						// ResetStatus runs after a successful delete, before the Exists checks
						// below read the file's state.
						destinationFile.ResetStatus();
					}
					else
					{
						_actionStatusIndex = -4;
						_actionResult = -1;
						_actionStatus = MessageConstants.Error;
						_actionRemarks = FileRedoErrorMessage;
						_actionDestination = destinationFolder.URL;
						_entryFileErrors++;
					}
				}
				// A missing destination marks the global file name as found. This keeps the
				// LastNVersions prepend branch below from choosing another name.
				if (!destinationFile.Exists)
				{
					_isGlobalFileNameFound = true;
				}

				// The existing-file option decides whether this call writes. _isNewVersionReached
				// latches: while it is true, later calls skip the comparisons in the first two
				// options and keep the default of writing.
				if (destinationFile.Exists)
				{
					if (_taskSettings.FileOptions.Option == ExistingFileSettingsOptions.CreateNewVersion && _isNewVersionReached == false)
					{
						isDestinationVersionDifferentCurrentCall = false;

						versionBaseType = destinationFile.Version.ToString();

						try
						{
							Convert.ToDouble(_actionSourceFileVersion);

							if (!String.IsNullOrEmpty(versionFrom))
							{
								isDestinationVersionDifferentCurrentCall = true;
							}
							else
							{
								isDestinationVersionDifferentCurrentCall = true;
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, IgnoreMajorVersionErrorMessage, ex.Message);
						}

						// The file is written when the source was modified after the destination,
						// or when the version check above set the flag.
						isDestinationVersionDifferent = DateTime.Compare(this._fileTimeLastModified, destinationFile.TimeLastModified) > 0 || isDestinationVersionDifferentCurrentCall;

						_isNewVersionReached = isDestinationVersionDifferent;
					}
					else if (_taskSettings.FileOptions.Option == ExistingFileSettingsOptions.NewVersions && _isNewVersionReached == false)
					{
						isDestinationVersionDifferentCurrentCall = false;

						versionBaseType = destinationFile.Version.ToString();

						try
						{
							Convert.ToDouble(_actionSourceFileVersion);

							if (!String.IsNullOrEmpty(versionFrom))
							{
								isDestinationVersionDifferentCurrentCall = true;
							}
							else
							{
								isDestinationVersionDifferentCurrentCall = true;
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, IgnoreMajorVersionErrorMessage, ex.Message);
						}

						isDestinationVersionDifferent = DateTime.Compare(this._fileTimeLastModified, destinationFile.TimeLastModified) > 0 || isDestinationVersionDifferentCurrentCall;

						_isNewVersionReached = isDestinationVersionDifferent;
					}
					else if (_taskSettings.FileOptions.Option == ExistingFileSettingsOptions.PrependOrAppend)
					{
						if (_taskSettings.FileOptions.VersionType == ExportVersionType.LatestVersion)
						{
							destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
						}
						else
						{
							if (spListItemFile != null)
							{
								// The new name is opened by major version 1.x, or by any minor
								// version whose minor part is 1, such as 0.1 or 2.1.
								if (_isMajorVersion && spListItemFile.Version.Major == 1)
								{
									destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
									this._globalFileName = destinationFile.Name;
								}
								else if (!_isMajorVersion && spListItemFile.Version.Minor == 1)
								{
									destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
									this._globalFileName = destinationFile.Name;
								}
								else if (_taskSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions || _taskSettings.FileOptions.VersionType == ExportVersionType.LastNDaysVersions || _taskSettings.FileOptions.VersionType == ExportVersionType.LastNVersions)
								{
									if (_isMajorVersion && spListItemFile.Version.ToString() == _taskSettings.FileOptions.VersionStartRange)
									{
										destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
										this._globalFileName = destinationFile.Name;
									}
									else if (!_isMajorVersion && spListItemFile.Version.ToString() == _taskSettings.FileOptions.VersionStartRange)
									{
										destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
										this._globalFileName = destinationFile.Name;
									}
									else if (_taskSettings.FileOptions.VersionType == ExportVersionType.LastNVersions && !_isGlobalFileNameFound)
									{
										destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
										this._globalFileName = destinationFile.Name;
										_isGlobalFileNameFound = true;
									}
								}
								else
								{
									// Any other version type keeps writing into the existing
									// destination file.
									isDestinationVersionDifferent = true;
								}
							}
							else if (this._globalFileName != string.Empty)
							{
								isDestinationVersionDifferent = true;
							}
							else if (spListItemFile == null && this._fileVersionCount == 0 && _taskSettings.FileOptions.VersionType != ExportVersionType.LatestVersion)
							{
								destinationFile = GetDestinationFileWithPrependText(destinationFile, destinationFolder);
							}
						}
					}
					else if (_isSinceLastUpdateUsed)
					{
						// Incremental mode: a version is written when it is newer than the last
						// migrated one, or when the source was modified after the destination. For
						// example, a versionFrom of 2.0 and a source of 2.1 give true. In
						// latest-version mode only the modification times are compared.
						isDestinationVersionDifferentCurrentCall = false;

						versionBaseType = destinationFile.Version.ToString();

						if (_taskSettings.FileOptions.VersionType != ExportVersionType.LatestVersion)
						{
							try
							{
								Version value = new Version(_actionSourceFileVersion);

								if (!String.IsNullOrEmpty(versionFrom))
								{
									Version matchedVersion = new Version(versionFrom);

									isDestinationVersionDifferentCurrentCall = value > matchedVersion;
								}
								else
								{
									isDestinationVersionDifferentCurrentCall = true;
								}

							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, IgnoreMajorVersionErrorMessage, ex.Message);
							}
						}

						isDestinationVersionDifferent = DateTime.Compare(this._fileTimeLastModified, destinationFile.TimeLastModified) > 0 || isDestinationVersionDifferentCurrentCall;

						if (!isDestinationVersionDifferent)
						{
							// A skip is tracked at once with result 2, and the method then carries
							// on. For library destinations, the import branches below return false
							// because isDestinationVersionDifferent is false.
							_actionResult = 2;
							_actionStatus = MessageConstants.Skipped;
							//Track the entry
							this.TrackImportProcess();
						}

						_isNewVersionReached = isDestinationVersionDifferent;
					}
				}

				// When the destination server family is above 1 and the source requires check-out,
				// the file is imported through PrepareFileImport and BeginFileImport and checked
				// in here. In that case neither stream branch runs.
				if (((int)_destinationList.ParentWeb.RequestManager.ServerVersion.Family > 1) && checkoutRequired)
				{
					if (PrepareFileImport(destinationFile, sourceFileURL, 1) && BeginFileImport(destinationFile, 1))
					{
						// The check-in comment comes from the source properties under
						// ExportCheckInCommentKey, and the version is preferred when one is being
						// copied. The comment stays empty when the key is missing or holds null.
						var checkInComment = string.Empty;
						if (spListItemFile != null)
						{
							if (spListItemFile.Properties.ContainsKey(ComponentConstants.ExportCheckInCommentKey) && spListItemFile.Properties[ComponentConstants.ExportCheckInCommentKey] != null)
							{
								checkInComment = spListItemFile.Properties[ComponentConstants.ExportCheckInCommentKey].ToString();
							}
						}
						else if (spDocumentFile != null && spDocumentFile.Properties.ContainsKey(ComponentConstants.ExportCheckInCommentKey) && spDocumentFile.Properties[ComponentConstants.ExportCheckInCommentKey] != null)
						{
							checkInComment = spDocumentFile.Properties[ComponentConstants.ExportCheckInCommentKey].ToString();
						}

						bool isCheckedOutExisting = false;
						// CheckIn sets isCheckedOutExisting. True is recorded as Success and false
						// as Information, both with result 1 and with full source and destination
						// details.
						destinationFile.CheckIn(checkInComment, ref isCheckedOutExisting);
						destinationFile.ResetStatus();
						if (isCheckedOutExisting)
						{
							_actionStatus = MessageConstants.Success;
							_actionResult = 1;
							_actionDestination = destinationFile.URL;
							_actionDestinationItemName = destinationFile.Name;
							_actionDestinationBaseURL = _destinationList.URL;
							if (sourceFile is IListItemFile)
							{
								_actionSource = spListItemFile.ParentFile.URL;
								_actionSourceBaseURL = this._sourceList.URL;
								_actionSourceItemName = spListItemFile.ParentFile.Name;
							}
							else
							{
								_actionSource = spDocumentFile.URL;
								_actionSourceBaseURL = this._sourceList.URL;
								_actionSourceItemName = spDocumentFile.Name;
							}
							//Track the entry
							this.TrackImportProcess();
						}
						else
						{
							_actionResult = 1;
							_actionStatus = MessageConstants.Information;
							_actionDestination = destinationFile.URL;
							_actionDestinationItemName = destinationFile.Name;
							_actionDestinationBaseURL = _destinationList.URL;
							if (sourceFile is IListItemFile)
							{
								_actionSource = spListItemFile.ParentFile.URL;
								_actionSourceBaseURL = this._sourceList.URL;
								_actionSourceItemName = spListItemFile.ParentFile.Name;
							}
							else
							{
								_actionSource = spDocumentFile.URL;
								_actionSourceBaseURL = this._sourceList.URL;
								_actionSourceItemName = spDocumentFile.Name;
							}
							//Track the entry
							this.TrackImportProcess();
						}
					}
				}
				else if (headerVersionStream != null)
				{
					// For BaseType 1 the stream is passed through RemoveProperties and imported as
					// a file. Any other base type stores it as a list item attachment, whatever
					// the version comparison gave.
					if (_destinationList.BaseType == 1)
					{
						if (isDestinationVersionDifferent)
						{
							this.ImportFile(destinationFile, sourceFileURL, 1, this.RemoveProperties(headerVersionStream, sourceFileName));

							// System metadata is written separately only when the destination
							// family is 2 or lower and versioning is on. No x64 updater able to
							// set metadata may be present, and column mapping must ask for the
							// modified date or the modified-by user.
							if (((int)_destinationList.ParentWeb.Version.VersionFamily <= 2) &&
												_destinationList.EnableVersioning && (_x64updater == null || !_x64updater.CanUpdateSystemMetadata) && _columnMappingSettings != null && (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy))
							{
								this.UpdateSystemData(destinationFile);
							}
						}
						else
						{
							return false;
						}
					}
					else
					{
						this.ImportFileAsListItemAttachment(destinationFolder, sourceFile, sourceFileName, 1, headerVersionStream, _fileSize);
					}
				}
				else if (!isversionEnabled)
				{
					// On the response path the HTTP response is handed to ImportFile. A
					// destination that is not older makes the method return false.
					if (isDestinationVersionDifferent)
					{
						this.ImportFile(destinationFile, sourceFileURL, 1, isversionEnabled, responseHttps);
						if (((int)this._destinationList.ParentWeb.Version.VersionFamily <= 2) &&
												_destinationList.EnableVersioning && (_x64updater == null || !_x64updater.CanUpdateSystemMetadata) && _columnMappingSettings != null && (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy))
						{
							this.UpdateSystemData(destinationFile);
						}
					}
					else
					{
						return false;
					}
				}

				if (headerVersionStream == null)
				{
					// With no stream, the empty-stream message is logged. A BaseType 1 destination
					// that is not older returns false before any post-processing.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, FileStreamExceptionMessage, FileStreamEmptyMessage);
					if ((_destinationList.BaseType == 1) && (!isDestinationVersionDifferent))
					{
						return false;
					}
				}

				// Post-processing runs only for the latest version of the item, and only when the
				// destination now exists.
				if (returnValue && this._isLatestVersion && destinationFile.Exists)
				{
					// For .aspx pages in a base template 117 list, the destination web's cached
					// copy of the file is deleted.
					if (_destinationList.BaseTemplate == 117 && destinationFile.Name.EndsWith(ComponentConstants.AspxFileExtension, StringComparison.InvariantCultureIgnoreCase))
					{
						_destinationList.ParentWeb.DeleteCachedFile(destinationFile.URL);
					}
					// When alerts are migrated, the source item ID is mapped to the destination
					// item ID. The ContainsKey check keeps the first mapping if the same source
					// item comes again.
					if (_taskSettings.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate && spDocumentFile != null && destinationFile != null && spDocumentFile.ListItem != null && destinationFile.ListItem != null && this._itemIdTable != null && !this._itemIdTable.ContainsKey(spDocumentFile.ListItem.ID))
					{
						this._itemIdTable.Add(spDocumentFile.ListItem.ID, destinationFile.ListItem.ID);
					}
					// The source item's workflow associations are copied into a list stored under
					// the destination item. This happens once per destination item, and only when
					// the source has at least one association.
					if (_taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None && spDocumentFile != null && destinationFile != null && spDocumentFile.ListItem != null && destinationFile.ListItem != null && this._workflowInstances != null && !this._workflowInstances.ContainsKey(destinationFile.ListItem) && spDocumentFile.ListItem.WorkflowAssociations.Count > 0)
					{
						List<ISPAssociation> associations = new List<ISPAssociation>();
						foreach (ISPAssociation association in spDocumentFile.ListItem.WorkflowAssociations)
						{
							associations.Add(association);
						}

						_workflowInstances.Add(destinationFile.ListItem, associations);
					}
					// 2013-style workflow instances are collected only in site-level runs where
					// both ends are in the SharePoint2013 family, and only when at least one
					// instance is found.
					if (_isSiteLevelMigration && _taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None && spDocumentFile != null && destinationFile != null && spDocumentFile.ParentList.ParentWeb.Version.VersionFamily == SPVersionFamily.SharePoint2013 && destinationFile.ParentList.ParentWeb.Version.VersionFamily == SPVersionFamily.SharePoint2013 && spDocumentFile.ListItem != null && destinationFile.ListItem != null && this._workflowInstances2013 != null && !this._workflowInstances2013.ContainsKey(destinationFile.ListItem))
					{
						List<string> workflowInstances = GetWorkflowInstances2013(spDocumentFile.ListItem);
						if (workflowInstances.Count > 0)
						{
							this._workflowInstances2013.Add(destinationFile.ListItem, workflowInstances);
						}
					}

					// spDocumentFile is null for attachment versions, so the navigation link is
					// updated only for documents.
					if (spDocumentFile != null)
						UpdateNavigationLink(_sourceList.ParentWeb, _destinationList.ParentWeb, spDocumentFile.URL, destinationFile.URL);

					// Web-part pages are collected only when existing web parts are retained and
					// page web parts are migrated. The destination must also not already be a
					// web-part page.
					if (_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Retain && _taskSettings.Webparts.pageWebparts == WebpartOptions.Migrate)
					{
						if (_taskSettings.Webparts.webPartAction != ExistingWebpartSettings.Retain || (_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Retain && !destinationFile.IsWebPartPage))
						{
							// Source pages in base template 117 and 116 lists are excluded, as are
							// version sources.
							if (spDocumentFile != null && spDocumentFile.IsWebPartPage && spDocumentFile.ParentList.BaseTemplate != 117 && spDocumentFile.ParentList.BaseTemplate != 116)
							{
								isPageWebPartFile = true;
								try
								{
									// Page details are grouped by source and target list URL,
									// compared case-insensitively. An existing WebPartManager for
									// the pair gets this file appended, and otherwise a new
									// manager is created. Errors are logged per file.
									IEnumerable<WebPartManager> webPartManager = _filePageWebparts.Cast<WebPartManager>().Where(mgr => string.Equals(mgr.SourceList.URL, _sourceList.URL, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mgr.TargetList.URL, _destinationList.URL, StringComparison.InvariantCultureIgnoreCase));

									FileWebParts fileWebParts = new FileWebParts();

									fileWebParts.SourceFileName = spDocumentFile.Name;
									fileWebParts.TargetFileName = destinationFile.Name;
									fileWebParts.SourceParentFolderUrl = spDocumentFile.ParentFolder.ServerRelativeURL;
									fileWebParts.TargetParentFolderUrl = destinationFile.ParentFolder.ServerRelativeURL;
									fileWebParts.ContentApprovalStatus = _contentApprovalStatus;
									fileWebParts.ContentApprovalStatusComment = _contentApprovalStatusComment;
									fileWebParts.FileCheckInComment = _fileCheckInComment;
									fileWebParts.FileCreatedById = _fileCreatedById;
									fileWebParts.FileModifiedById = _fileModifiedById;
									fileWebParts.FileTimeCreated = _fileTimeCreated;
									fileWebParts.FileTimeCreatedUtc = _fileTimeCreatedUtc;
									fileWebParts.FileTimeLastModified = _fileTimeLastModified;
									fileWebParts.FileTimeLastModifiedUtc = _fileTimeLastModifiedUtc;
									fileWebParts.IsFilePublishNeeded = _isFilePublishNeeded;

									if (webPartManager.Count() == 0)
									{
										WebPartManager webPartManager1 = new WebPartManager();
										webPartManager1.SourceList = spDocumentFile.ParentList;
										webPartManager1.TargetList = destinationFile.ParentList;
										webPartManager1.FileWebPartDetails.Add(fileWebParts);
										_filePageWebparts.Add(webPartManager1);
									}
									else if (webPartManager.Count() > 0)
									{
										WebPartManager webPartManager1 = new WebPartManager();
										webPartManager1 = webPartManager.FirstOrDefault();
										webPartManager1.FileWebPartDetails.Add(fileWebParts);
									}
								}
								catch (Exception ex)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, FileWebpartPassErrorMessage, new object[2] { destinationFile.Name, ex.Message });
								}

								// For runs that are not site-level, one web-level WebPartManager
								// is registered for each pair of source and target web URLs.
								if (!_isSiteLevelMigration)
								{
									try
									{
										if (_webPartsForListLevel.Cast<WebPartManager>().Where(mgr => string.Equals(mgr.SourceURl, _sourceList.ParentWeb.AbsoluteURL, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mgr.TargetUrl, _destinationList.ParentWeb.AbsoluteURL, StringComparison.InvariantCultureIgnoreCase)).Count() == 0)
										{
											WebPartManager webPartManager = new WebPartManager();
											webPartManager.SourceWeb = _sourceList.ParentWeb;
											webPartManager.TargetWeb = _destinationList.ParentWeb;
											webPartManager.SourceURl = _sourceList.ParentWeb.AbsoluteURL;
											webPartManager.TargetUrl = _destinationList.ParentWeb.AbsoluteURL;

											_webPartsForListLevel.Add(webPartManager);
										}
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, WebpartPassErrorMessage, ex.Message);
									}
								}
							}

							try
							{
								// For a document of the document file type that is not a web-part
								// page, links in the destination are rewritten from the source
								// web's local path through the x64 updater. A web at the host root
								// passes "/".
								if (!isPageWebPartFile
									&& spDocumentFile.FileType.Equals(ComponentConstants.DocumentFileType, StringComparison.InvariantCultureIgnoreCase)
									&& _x64updater != null && _x64updater.CanUpdateSystemMetadata)
								{
									string sourceListPath = string.Empty;
									Uri sourceListUrlObj = new Uri(_sourceList.ParentWeb.AbsoluteURL);
									sourceListPath = sourceListUrlObj.LocalPath;
									if (string.IsNullOrEmpty(sourceListPath.Trim()))
									{
										sourceListPath = ComponentConstants.Slash;
									}
									if (sourceListPath != null && sourceListPath != string.Empty)
									{
										try
										{
											this._x64updater.ReplaceLinks(sourceListPath, destinationFile.URL);
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, X64MetadataLinksErrorMessage, ex.Message);
										}
									}
								}
							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, UnknownExceptionMessage, ex.Message);
							}

							if (!isPageWebPartFile)
							{
								try
								{
									// Files that are not web-part pages and were left checked out
									// are checked in. This is a minor check-in when the source
									// required check-out, and an overwrite check-in otherwise.
									destinationFile.ResetStatus();
									if (destinationFile.IsCheckedOut)
									{
										if (checkoutRequired)
										{
											destinationFile.CheckIn(string.Empty, CheckInType.MinorCheckIn);
										}
										else
										{
											destinationFile.CheckIn(string.Empty, CheckInType.OverwriteCheckIn);
										}
									}
								}
								catch (Exception ex)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, NoCheckInMessage, ex.Message);
								}
							}
						}
					}

					// Permissions are copied only for whole documents, when permission migration
					// is on and the source family is above 0. The List and Both option types
					// always qualify, and Site qualifies only in web-level runs.
					if (spDocumentFile != null && (_taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate) && ((int)_sourceList.ParentWeb.Version.VersionFamily > 0))
					{
						if ((this.isWebLevelMigration && (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Site || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both)) || (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both))
						{
							this.BreakRoleInheritance(spDocumentFile, true, destinationFile.AbsoluteURL, destinationFile.URL, sourceFileURL, spDocumentFile.HasUniqueRoleAssignments);
						}
					}

					// Buffered version details are flushed when web parts are retained and
					// migrated, or when permissions are migrated from a family above 0. A pending
					// _itemStatus is added first. Every entry is then replayed into the _action*
					// fields and tracked.
					if ((_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Retain && _taskSettings.Webparts.pageWebparts == WebpartOptions.Migrate) || (_taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate) && ((int)_sourceList.ParentWeb.Version.VersionFamily > 0))
					{
						if (!string.IsNullOrEmpty(_itemStatus))
						{
							_actionDestinationItemName = destinationFile.Name;
							if (spDocumentFile != null)
							{
								_actionSourceItemName = spDocumentFile.Name;
							}
							ActionVersionDetails versionDetails = new ActionVersionDetails(_actionDestination, _actionSourceItemName, _actionDestinationItemName, _actionSourceFileVersion, _actionDestinationFileVersion, _actionFileSize, _itemStatus, _actionRemarks, _itemResult);
							_actionVersionDetails.Add(versionDetails);
							_itemStatus = string.Empty;
						}

						foreach (ActionVersionDetails actionDetails in _actionVersionDetails)
						{
							_actionDestination = actionDetails.DestinationURL;
							_actionSourceItemName = actionDetails.SourceName;
							_actionDestinationItemName = actionDetails.DestinationName;
							_actionSourceFileVersion = actionDetails.SourceVersion;
							_actionDestinationFileVersion = actionDetails.DestinationVersion;
							_actionFileSize = actionDetails.FileSize;
							_actionStatus = actionDetails.Status;
							_actionResult = actionDetails.Result;

							this.TrackImportProcess();
						}
					}
					try
					{
						// When the destination metadata holds the hidden check-out key, every
						// other entry is cleared, that one value is written back, and system data
						// is persisted. Errors here are only logged.
						if (destinationFile.MetaInfo[ComponentConstants.HiddenCheckout] != null)
						{
							string CheckValue = destinationFile.MetaInfo[ComponentConstants.HiddenCheckout];

							destinationFile.MetaInfo.Clear();

							destinationFile.AddMetaInfo(ComponentConstants.HiddenCheckout, CheckValue);

							destinationFile.UpdateMetaInfo(false, "");

							this.PersistSystemData(destinationFile);
						}
					}
					catch (Exception metadataEx)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, MetadataCustomizationErrorMessage, metadataEx.Message);
					}
				}

				// For earlier versions a pending status is buffered instead of tracked, under the
				// same condition as the flush above. It is reported when the latest version
				// reaches that flush.
				if (!this._isLatestVersion)
				{
					if (!string.IsNullOrEmpty(_itemStatus))
					{
						if (_taskSettings.Webparts.webPartAction == ExistingWebpartSettings.Retain && _taskSettings.Webparts.pageWebparts == WebpartOptions.Migrate || (_taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate) && ((int)_sourceList.ParentWeb.Version.VersionFamily > 0))
						{
							ActionVersionDetails versionDetails = new ActionVersionDetails(_actionDestination, _actionSourceItemName, _actionDestinationItemName, _actionSourceFileVersion, _actionDestinationFileVersion, _actionFileSize, _itemStatus, _actionRemarks, _itemResult);
							_actionVersionDetails.Add(versionDetails);
							_itemStatus = string.Empty;
						}
					}
				}

				// This is the final check-in and metadata step for files that are not web-part
				// pages. Errors are logged and do not change the return value.
				if (!isPageWebPartFile)
				{
					try
					{
						if (checkoutRequired)
						{
							destinationFile.ResetStatus();
							if (destinationFile.IsCheckedOut)
							{
								destinationFile.CheckIn(string.Empty, CheckInType.MinorCheckIn);
							}
						}
						// System data is persisted when the destination family is 3 or lower and
						// no x64 updater can set metadata. Column mapping must also ask for the
						// modified date or the modified-by user.
						if (returnValue && destinationFile.Exists && (int)_destinationList.ParentWeb.Version.VersionFamily <= 3)
						{
							if (_x64updater == null || !_x64updater.CanUpdateSystemMetadata)
							{
								if (_columnMappingSettings != null)
								{
									if (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
									{
										this.PersistSystemData(destinationFile);
									}
								}
							}
						}
					}
					catch (Exception metadataEx)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, MetadataCustomizationErrorMessage, metadataEx.Message);
					}
				}
			}
			catch (Exception ex)
			{
				// Any uncaught failure becomes an error entry against the destination folder, with
				// a result of -1, and _entryFileErrors counts it.
				returnValue = false;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogTitle, FileStreamExceptionMessage, ex.Message);
				_actionStatusIndex = -4;
				_actionResult = -1;
				_actionStatus = MessageConstants.Error;
				_actionRemarks = ex.Message;
				_actionDestination = destinationFolder.URL;
				_entryFileErrors++;
			}
			finally
			{
				// The stream and response are always closed, including on the early returns.
				if (responseHttps != null)
				{
					responseHttps.Close();
					responseHttps = null;
				}
				if (headerVersionStream != null)
				{
					headerVersionStream.Close();
					headerVersionStream.Dispose();
					headerVersionStream = null;
				}
			}

			if (!returnValue)
			{
				// Failures set _isFileImportFailed and are tracked after cleanup, so the tracked
				// entry carries the error fields set in the catch.
				_isFileImportFailed = true;
				//Track the entry
				this.TrackImportProcess();
			}

			return returnValue;
		}

		#endregion
	}
}
