/*
 * Handles the metadata steps of moving an item during an export: filling placeholders in approver
 * comments, recording which content types are used, writing a folder's metadata and logging the
 * result, putting a destination content type on a file, list item or folder, and turning a source
 * approval status into a destination status. The methods pass results through instance fields
 * rather than return values. The _action* fields hold the current action's record and are filled
 * before TrackImportProcess and UpdateRunnerUI are called. SetContentType leaves the resolved type
 * in _destinationContentType, and SetContentApprovalStatus leaves its status in
 * _contentApprovalStatus. Both return a message that is empty when nothing went wrong or nothing
 * needed doing.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Text;
using Pelvera.DMS;
using Pelvera.XPlica.Exporting.XPlicaListManagement10;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using ResourceStrings = Pelvera.XPlica.Exporting.XPlicaListManagement15.br;
using SPContentApprovalStatusType = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType;
using folder = Pelvera.SharePoint.Remoting.SPFolder;
using @file = Pelvera.SharePoint.Remoting.SPFile;
using listItem = Pelvera.SharePoint.Remoting.SPListItem;
using contentType = Pelvera.SharePoint.Remoting.SPContentType;
using Pelvera.XPlica.Exporting.SOM;
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		/// <summary>
		/// Replaces the task-name and destination-user placeholders only when either the file or
		/// the folder approver-comment option is FromSource; otherwise the input comes back
		/// unchanged. A null comment or a null destination user name throws inside the try, so the
		/// result is then an empty string.
		/// </summary>
		private string GetApproverComments(string approverComments, bool isReplaceSlash)
		{
			string result = string.Empty;
			// The destination user name is read once into a local, so both branches below insert
			// the same value.
			string destinationDomainUserName = _destinationDomainUserName;
			try
			{
				result = approverComments;
				if (_columnMappingSettings.MetadataSettings.FileApproverCommentsOption == ApproverCommentOptions.FromSource || _columnMappingSettings.MetadataSettings.FolderApproverCommentsOption == ApproverCommentOptions.FromSource)
				{
					if (isReplaceSlash)
					{
						// The order matters. The abl-to-bkr replacement runs on the comment before
						// the task name and user name are inserted, so those inserted values are
						// not converted by it. The user name is converted separately, and only
						// when it does not already contain bkr. A user name that already contains
						// bkr is inserted as is.
						result = result.Replace(ResourceStrings.abl(), ResourceStrings.bkr()).Replace(ResourceStrings.bks(), _taskName).Replace(ResourceStrings.bkt(), destinationDomainUserName.Contains(ResourceStrings.bkr()) ? destinationDomainUserName : destinationDomainUserName.Replace(ResourceStrings.abl(), ResourceStrings.bkr()));
					}
					else
					{
						result = result.Replace(ResourceStrings.bks(), _taskName).Replace(ResourceStrings.bkt(), destinationDomainUserName);
					}
				}
			}
			catch (Exception ex)
			{
				result = "";
				// The exception message is logged, and the comment itself is replaced by an empty
				// string.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.bku(), ResourceStrings.bkv(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// The first source registered for a content-type name is kept. Later calls with the same
		/// name, even with a different source, leave the entry unchanged.
		/// </summary>
		private void AddContentTypeInUsedList(string contentTypeName, ContentTypeSource source)
		{
			if (!_listCache.UsedContentTypes.ContainsKey(contentTypeName))
			{
				_listCache.UsedContentTypes.Add(contentTypeName, source);
			}
		}

		/// <summary>
		/// Builds and reports one action record for a folder's metadata update. It also disposes
		/// targetFolder on every path and advances ProcessIndex by innerProcessIndex whatever the
		/// outcome. The result is true unless SaveMetadata returns false or throws.
		/// </summary>
		private bool UpdateMetadataValues(folder targetFolder, folder sourceFolder, double innerProcessIndex)
		{
			// Starts at true, so skipping the import or having a flagged error still returns true.
			// Only a failed save returns false.
			bool isUpdated = true;
			// Resets the shared action record for this folder, because these fields still hold the
			// previous action's values.
			_actionName = ResourceStrings.bkl();
			_actionSource = sourceFolder.GetFullUrl();
			_actionSourceBaseURL = sourceFolder.__nd8854e557838932bfe799d76().GetFullUrl();
			_actionDestination = targetFolder.GetFullUrl();
			_actionDestinationBaseURL = targetFolder.__nd8854e557838932bfe799d76().GetFullUrl();
			_actionSorceItemID = sourceFolder.GetObjectId().ToString();
			_actionResult = 0;
			_actionRemarks = "";
			_actionStatus = "";
			_actionTime = DateTime.Now;
			_actionStatusIndex = 0;
			UpdateRunnerUI(_actionName, _index, TaskRunnerCore.UIUpdateState.Migration);
			// PrepareFolderImport is not called at all when the folder option is DoNotImport; in that
			// case nothing is tracked and the method returns true.
			if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DoNotImport && PrepareFolderImport(targetFolder, sourceFolder))
			{
				// Marks the record as successful to begin with. It becomes -800 when the save
				// fails, or when there is a content-type error without a mandatory-metadata error.
				// With a mandatory-metadata error it stays 1 and the status stays empty.
				_actionResult = 1;
				string errorMessage = string.Empty;
				// The folder is saved only when neither the mandatory-metadata flag nor the
				// content-type flag was raised by the preparation step.
				if (!_isMandatoryMetadataError && !_isContentTypeError)
				{
					try
					{
						isUpdated = targetFolder.SaveMetadata();
					}
					catch (Exception ex)
					{
						isUpdated = false;
						errorMessage = ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.alf(), ResourceStrings.bkm(), _actionDestination, errorMessage);
					}
					finally
					{
						// In the finally block, a failed save adds to the remarks only when an
						// exception supplied a message. A plain false return from SaveMetadata
						// sets the status and leaves the remarks as they were.
						if (isUpdated)
						{
							_actionStatus = ResourceStrings.bkn();
						}
						else
						{
							_actionResult = -800;
							_actionStatus = ResourceStrings.bko();
							if (errorMessage != string.Empty)
							{
								_actionRemarks = AppendActionString(errorMessage, _actionRemarks);
							}
						}
					}
					// Runs after the save attempt whether or not the save succeeded, but only on
					// this no-error branch.
					PersistSystemData(targetFolder);
				}
				else if (!_isMandatoryMetadataError)
				{
					_actionResult = -800;
					_actionStatus = ResourceStrings.bko();
				}
				if (_isMetadataError)
				{
					// The flag is set before TrackTaskProcessDetails is called, so later folders
					// skip that call while the flag stays true.
					if (!_doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
					{
						_doesContainMetadataExtractionError = true;
						TrackTaskProcessDetails();
					}
					if (_metadataErrorDescription != string.Empty)
					{
						TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
						_actionRemarks = AppendActionString(_actionRemarks, ResourceStrings.bkp() + _metadataErrorDescription);
					}
				}
				// Each of the four audit descriptions (created by, modified by, created date,
				// modified date) goes to _actionRemarks when its error flag is set, and to
				// _actionInfo otherwise. The separator aad is added only when the target is not
				// empty and does not already end with it. For example, remarks "X" plus
				// description "Y" becomes "X" + aad + "Y", while empty remarks become just "Y".
				if (!string.IsNullOrEmpty(_createdByErrorDescription))
				{
					if (_isCreatedByError)
					{
						if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(ResourceStrings.aad()))
						{
							_actionRemarks += ResourceStrings.aad();
						}
						_actionRemarks += _createdByErrorDescription;
					}
					else
					{
						if (_actionInfo != string.Empty && !_actionInfo.EndsWith(ResourceStrings.aad()))
						{
							_actionInfo += ResourceStrings.aad();
						}
						_actionInfo += _createdByErrorDescription;
					}
				}
				if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
				{
					if (_isModifiedByError)
					{
						if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(ResourceStrings.aad()))
						{
							_actionRemarks += ResourceStrings.aad();
						}
						_actionRemarks += _modifiedByErrorDescription;
					}
					else
					{
						if (_actionInfo != string.Empty && !_actionInfo.EndsWith(ResourceStrings.aad()))
						{
							_actionInfo += ResourceStrings.aad();
						}
						_actionInfo += _modifiedByErrorDescription;
					}
				}
				if (!string.IsNullOrEmpty(_createdDateErrorDescription))
				{
					if (_isCreatedDateError)
					{
						if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(ResourceStrings.aad()))
						{
							_actionRemarks += ResourceStrings.aad();
						}
						_actionRemarks += _createdDateErrorDescription;
					}
					else
					{
						if (_actionInfo != string.Empty && !_actionInfo.EndsWith(ResourceStrings.aad()))
						{
							_actionInfo += ResourceStrings.aad();
						}
						_actionInfo += _createdDateErrorDescription;
					}
				}
				if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
				{
					if (_isModifiedDateError)
					{
						if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(ResourceStrings.aad()))
						{
							_actionRemarks += ResourceStrings.aad();
						}
						_actionRemarks += _modifiedDateErrorDescription;
					}
					else
					{
						if (_actionInfo != string.Empty && !_actionInfo.EndsWith(ResourceStrings.aad()))
						{
							_actionInfo += ResourceStrings.aad();
						}
						_actionInfo += _modifiedDateErrorDescription;
					}
				}
				// The content-type description is prefixed with bkq and appended to the remarks. A
				// separator is added first when the remarks are not empty and do not end with aad.
				if (_isContentTypeError)
				{
					if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(ResourceStrings.aad()))
					{
						_actionRemarks += ResourceStrings.adt();
					}
					_actionRemarks = _actionRemarks + ResourceStrings.bkq() + _contentTypeErrorDescription;
				}
				// Reports the completed record once, after all remarks, info and status have been
				// assembled.
				TrackImportProcess();
			}
			// The folder is disposed even when the import was skipped, so callers must not use it
			// after this call. Setting it to null only clears the local parameter.
			if (targetFolder != null)
			{
				targetFolder.Dispose();
				targetFolder = null;
			}
			// The progress counter moves forward whether or not the update succeeded.
			ProcessIndex += innerProcessIndex;
			UpdateRunnerUI(_actionName, _index, TaskRunnerCore.UIUpdateState.Migration);
			return isUpdated;
		}

		/// <summary>
		/// Trims both sides and compares using the invariant culture, ignoring case, so " Doc "
		/// matches "doc". An empty collection returns false. A null target or a null element throws
		/// on Trim.
		/// </summary>
		private bool ContainsCaseInSensitive(StringCollection values, string targetValue)
		{
			bool result = false;
			targetValue = targetValue.Trim();
			foreach (string value in values)
			{
				if (string.Compare(value.Trim(), targetValue, ignoreCase: true, CultureInfo.InvariantCulture) == 0)
				{
					result = true;
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// For a file, looks up the content type by trimmed name in the destination list and stages
		/// both the content-type name field and the content-type ID field. If the type is missing,
		/// it tries to add the source's type to the destination list first. The return value is a
		/// message, and is empty on success, when no type was added, or on an exception.
		/// </summary>
		private string SetContentType(file file, string contentTypeName)
		{
			string result = "";
			string fieldValue = "";
			string fieldText = "";
			try
			{
				// Cleared first so that after the call a null name or a failed lookup leaves
				// _destinationContentType null.
				_destinationContentType = null;
				if (contentTypeName != null)
				{
					_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
					if (_destinationContentType != null)
					{
						// For files, a destination type whose Id starts with bee is rejected with
						// the bkg message. The folder overload accepts only such Ids.
						if (!_destinationContentType.Id.StartsWith(ResourceStrings.bee(), StringComparison.InvariantCultureIgnoreCase))
						{
							// GetCompiledValue fills fieldText by reference with the text to
							// stage. fieldValue is filled as well but is not used afterwards.
							_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
							file.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
							_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
							file.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
						}
						else
						{
							result = string.Format(ResourceStrings.bkg(), contentTypeName);
						}
					}
					if (_destinationContentType == null)
					{
						// The missing type is added only if the x64 updater can update system
						// metadata or the value read through the destination list's GetWeb chain
						// is above 1. When that value is 1 or less, this condition guarantees
						// _x64updater is not null further down.
						if (_x64updater != null && _x64updater.CanUpdateSystemMetadata || (int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
						{
							// Only FromSource tries to add the type. With any other
							// option, the method returns an empty string and leaves the content
							// type unset.
							if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.FromSource)
							{
								// The list only ever holds the one source type found by name. It
								// feeds the name list used on the x64 updater path.
								List<contentType> sourceContentTypes = new List<contentType>();
								string[] associationErrors = new string[0];
								string xPlicaDestinationRightName = "";
								sourceContentTypes.Add(_sourceList.FindContentType(contentTypeName));
								// When the server family is above 1, the list's own
								// AssociateListContentType is used. Its single error string is
								// wrapped into a one-element array so both paths share the error
								// handling below.
								if ((int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
								{
									string associationError = _destinationList.AssociateListContentType(_sourceList.FindContentType(contentTypeName), ref xPlicaDestinationRightName);
									if (associationError != string.Empty)
									{
										associationErrors = new string[1]
										{
											associationError
										};
									}
								}
								else
								{
									List<string> contentTypeNames = new List<string>();
									foreach (contentType sourceContentType in sourceContentTypes)
									{
										contentTypeNames.Add(sourceContentType.__ne4a280d20f0fb19bff4121a7);
									}
									associationErrors = _x64updater.AssociateContentTypes(contentTypeNames.ToArray(), _destinationList.GetServiceListName());
								}
								// A null or empty error array counts as success. On failure the
								// shared action record is overwritten with a list-level record:
								// result -1, both list URLs, status bke + name + bkf, and every
								// error on its own line in the remarks. That record is reported at
								// once, and the method returns an empty string.
								if (associationErrors != null && associationErrors.Count() > 0)
								{
									_actionResult = -1;
									_actionSourceBaseURL = _sourceList.GetFullUrl();
									_actionDestinationBaseURL = _destinationList.GetFullUrl();
									_actionStatus = ResourceStrings.bke() + contentTypeName + ResourceStrings.bkf();
									_actionSorceItemID = _sourceList.GetObjectId().ToString();
									StringBuilder stringBuilder = new StringBuilder();
									foreach (string error in associationErrors)
									{
										stringBuilder.Append(error);
										stringBuilder.AppendLine();
									}
									_actionRemarks = stringBuilder.ToString();
									TrackImportProcess();
								}
								else
								{
									// The cached content types are cleared so the lookup can see
									// the type that was just added. If the lookup still returns
									// null, reading Id throws and the catch returns an empty
									// string.
									_destinationList.ClearCachedContentTypes();
									_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
									if (!_destinationContentType.Id.StartsWith(ResourceStrings.bee(), StringComparison.InvariantCultureIgnoreCase))
									{
										_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
										file.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
										_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
										file.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
									}
									else
									{
										result = string.Format(ResourceStrings.bkg(), contentTypeName);
									}
								}
							}
						}
						else
						{
							// The bkj message is returned when the type is missing and neither the
							// x64 updater nor the server family allows adding it.
							result = string.Format(ResourceStrings.bkj(), contentTypeName);
						}
					}
				}
				return result;
			}
			catch (Exception ex)
			{
				// Exceptions are logged with bkk. The empty return value is the same as the one
				// for success.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.alf(), ResourceStrings.bkk(), ex.Message);
			}
			return "";
		}

		/// <summary>
		/// Works like the file overload, using the same file content-type option and the same bkj
		/// message. The difference is that a type found on the first lookup is staged with no Id
		/// prefix check. The bee check applies only after a new association.
		/// </summary>
		private string SetContentType(listItem item, string contentTypeName)
		{
			string result = "";
			string fieldValue = "";
			string fieldText = "";
			try
			{
				_destinationContentType = null;
				if (contentTypeName != null)
				{
					_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
					if (_destinationContentType != null)
					{
						_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
						item.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
						_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
						item.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
					}
					if (_destinationContentType == null)
					{
						if (_x64updater != null && _x64updater.CanUpdateSystemMetadata || (int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
						{
							if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.FromSource)
							{
								List<contentType> sourceContentTypes = new List<contentType>();
								string[] associationErrors = new string[0];
								string xPlicaDestinationRightName = "";
								sourceContentTypes.Add(_sourceList.FindContentType(contentTypeName));
								if ((int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
								{
									string associationError = _destinationList.AssociateListContentType(_sourceList.FindContentType(contentTypeName), ref xPlicaDestinationRightName);
									if (associationError != string.Empty)
									{
										associationErrors = new string[1]
										{
											associationError
										};
									}
								}
								else
								{
									List<string> contentTypeNames = new List<string>();
									foreach (contentType sourceContentType in sourceContentTypes)
									{
										contentTypeNames.Add(sourceContentType.__ne4a280d20f0fb19bff4121a7);
									}
									associationErrors = _x64updater.AssociateContentTypes(contentTypeNames.ToArray(), _destinationList.GetServiceListName());
								}
								if (associationErrors != null && associationErrors.Count() > 0)
								{
									_actionResult = -1;
									_actionSourceBaseURL = _sourceList.GetFullUrl();
									_actionDestinationBaseURL = _destinationList.GetFullUrl();
									_actionStatus = ResourceStrings.bke() + contentTypeName + ResourceStrings.bkf();
									_actionSorceItemID = _sourceList.GetObjectId().ToString();
									StringBuilder stringBuilder = new StringBuilder();
									foreach (string error in associationErrors)
									{
										stringBuilder.Append(error);
										stringBuilder.AppendLine();
									}
									_actionRemarks = stringBuilder.ToString();
									TrackImportProcess();
								}
								else
								{
									_destinationList.ClearCachedContentTypes();
									_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
									if (!_destinationContentType.Id.StartsWith(ResourceStrings.bee(), StringComparison.InvariantCultureIgnoreCase))
									{
										_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
										item.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
										_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
										item.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
									}
									else
									{
										result = string.Format(ResourceStrings.bkg(), contentTypeName);
									}
								}
							}
						}
						else
						{
							result = string.Format(ResourceStrings.bkj(), contentTypeName);
						}
					}
				}
				return result;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.alf(), ResourceStrings.bkk(), ex.Message);
			}
			return "";
		}

		/// <summary>
		/// Works like the file overload, but uses the folder content-type option. A found type must
		/// have an Id starting with bee, or the bkd message is returned. The fallback message is
		/// bkh, and exceptions are logged with bki.
		/// </summary>
		private string SetContentType(folder targetFolder, string contentTypeName)
		{
			string result = "";
			string fieldValue = "";
			string fieldText = "";
			try
			{
				_destinationContentType = null;
				if (contentTypeName != null)
				{
					_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
					if (_destinationContentType != null)
					{
						if (_destinationContentType.Id.StartsWith(ResourceStrings.bee(), StringComparison.InvariantCultureIgnoreCase))
						{
							_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
							targetFolder.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
							_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
							targetFolder.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
						}
						else
						{
							result = string.Format(ResourceStrings.bkd(), contentTypeName);
						}
					}
					if (_destinationContentType == null)
					{
						if (_x64updater != null && _x64updater.CanUpdateSystemMetadata || (int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
						{
							if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.FromSource)
							{
								List<contentType> sourceContentTypes = new List<contentType>();
								string[] associationErrors = new string[0];
								string xPlicaDestinationRightName = "";
								sourceContentTypes.Add(_sourceList.FindContentType(contentTypeName));
								if ((int)_destinationList.GetWeb().GetObjectVersion().GetServerFamily() > 1)
								{
									string associationError = _destinationList.AssociateListContentType(_sourceList.FindContentType(contentTypeName), ref xPlicaDestinationRightName);
									if (associationError != string.Empty)
									{
										associationErrors = new string[1]
										{
											associationError
										};
									}
								}
								else
								{
									List<string> contentTypeNames = new List<string>();
									foreach (contentType sourceContentType in sourceContentTypes)
									{
										contentTypeNames.Add(sourceContentType.__ne4a280d20f0fb19bff4121a7);
									}
									associationErrors = _x64updater.AssociateContentTypes(contentTypeNames.ToArray(), _destinationList.GetServiceListName());
								}
								if (associationErrors != null && associationErrors.Count() > 0)
								{
									_actionResult = -1;
									_actionSourceBaseURL = _sourceList.GetFullUrl();
									_actionDestinationBaseURL = _destinationList.GetFullUrl();
									_actionStatus = ResourceStrings.bke() + contentTypeName + ResourceStrings.bkf();
									_actionSorceItemID = _sourceList.GetObjectId().ToString();
									StringBuilder stringBuilder = new StringBuilder();
									foreach (string error in associationErrors)
									{
										stringBuilder.Append(error);
										stringBuilder.AppendLine();
									}
									_actionRemarks = stringBuilder.ToString();
									TrackImportProcess();
								}
								else
								{
									_destinationList.ClearCachedContentTypes();
									_destinationContentType = _destinationList.FindContentType(contentTypeName.Trim());
									// After a successful association, a type whose Id does not
									// start with bee still returns the bkg message rather than
									// bkd.
									if (_destinationContentType.Id.StartsWith(ResourceStrings.bee(), StringComparison.InvariantCultureIgnoreCase))
									{
										_listCache.ContentTypeField.GetCompiledValue(_destinationContentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);
										targetFolder.StageMetadataValue(_listCache.ContentTypeField.GetInternalName(), fieldText);
										_listCache.ContentTypeIDField.GetCompiledValue(_destinationContentType.Id, ref fieldValue, ref fieldText, false);
										targetFolder.StageMetadataValue(_listCache.ContentTypeIDField.GetInternalName(), fieldText);
									}
									else
									{
										result = string.Format(ResourceStrings.bkg(), contentTypeName);
									}
								}
							}
						}
						else
						{
							result = string.Format(ResourceStrings.bkh(), contentTypeName);
						}
					}
				}
				return result;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.alf(), ResourceStrings.bki(), ex.Message);
			}
			return "";
		}

		/// <summary>
		/// Maps a source approval status to _contentApprovalStatus and returns an empty string, or
		/// a bjv message when the status is not recognized. When nothing matches, the default set
		/// below stays in place.
		/// </summary>
		private string SetContentApprovalStatus(string contentApprovalStatus, bool isFolder, Dictionary<string, int> statusTable)
		{
			string result = "";
			try
			{
				// The default is Pending. Non-folder items get Draft instead when the destination
				// list's check returns true.
				_contentApprovalStatus = SPContentApprovalStatusType.Pending;
				if (!isFolder && _destinationList.__n1c5b1d8e326d96069b1abf1a())
				{
					_contentApprovalStatus = SPContentApprovalStatusType.Draft;
				}
				// A null status keeps the default and returns an empty string.
				if (contentApprovalStatus != null)
				{
					// A table entry takes precedence over the fixed strings below. The key must
					// match as the dictionary compares it, with no trimming. Its value is cast to
					// DMSApprovalStatus.
					if (statusTable != null && statusTable.ContainsKey(contentApprovalStatus))
					{
						switch ((DMSApprovalStatus)statusTable[contentApprovalStatus])
						{
						case DMSApprovalStatus.ApprovalStatusApproved:
							_contentApprovalStatus = SPContentApprovalStatusType.Approved;
							break;
						case DMSApprovalStatus.ApprovalStatusRejected:
							_contentApprovalStatus = SPContentApprovalStatusType.Denied;
							break;
						case DMSApprovalStatus.ApprovalStatusPending:
							_contentApprovalStatus = SPContentApprovalStatusType.Pending;
							break;
						case DMSApprovalStatus.ApprovalStatusDraft:
							_contentApprovalStatus = SPContentApprovalStatusType.Draft;
							break;
						case DMSApprovalStatus.ApprovalStatusScheduled:
							_contentApprovalStatus = SPContentApprovalStatusType.Scheduled;
							break;
						default:
							// An unmapped enum value returns the bjv message, logs it, and keeps
							// the default status.
							result = string.Format(ResourceStrings.bjv(), contentApprovalStatus);
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.mh(), ResourceStrings.bjw(), contentApprovalStatus);
							break;
						}
					}
					else if (string.Compare(ResourceStrings.bjx(), contentApprovalStatus.Trim(), ignoreCase: true, CultureInfo.InvariantCulture) == 0)
					{
						// Without a table entry, the trimmed status is compared, ignoring case,
						// with five fixed strings in turn. The first one that matches decides the
						// status.
						_contentApprovalStatus = SPContentApprovalStatusType.Approved;
					}
					else if (string.Compare(ResourceStrings.bjy(), contentApprovalStatus.Trim(), ignoreCase: true, CultureInfo.InvariantCulture) == 0)
					{
						_contentApprovalStatus = SPContentApprovalStatusType.Denied;
					}
					else if (string.Compare(ResourceStrings.bjz(), contentApprovalStatus.Trim(), ignoreCase: true, CultureInfo.InvariantCulture) == 0)
					{
						_contentApprovalStatus = SPContentApprovalStatusType.Pending;
					}
					else if (string.Compare(ResourceStrings.bka(), contentApprovalStatus.Trim(), ignoreCase: true, CultureInfo.InvariantCulture) == 0)
					{
						_contentApprovalStatus = SPContentApprovalStatusType.Draft;
					}
					else if (string.Compare(ResourceStrings.bkb(), contentApprovalStatus.Trim(), ignoreCase: true, CultureInfo.InvariantCulture) == 0)
					{
						_contentApprovalStatus = SPContentApprovalStatusType.Scheduled;
					}
					else
					{
						// An unmatched string returns the bjv message without logging it, unlike
						// the table branch.
						result = string.Format(ResourceStrings.bjv(), contentApprovalStatus);
					}
				}
			}
			catch (Exception ex)
			{
				// On an exception the message is logged, and whatever result was already set is
				// returned.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.mh(), ResourceStrings.bkc(), ex.Message);
			}
			return result;
		}
	}
}
