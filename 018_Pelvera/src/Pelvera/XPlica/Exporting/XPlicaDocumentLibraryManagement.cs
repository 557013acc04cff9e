/*
 * Runs the per-file import step and the saves that follow it. ImportFiles filters and imports a
 * file and, when updates are allowed, saves the list item through UpdateListItem. Its finally
 * block folds metadata, property and approval details into the status text, writes the status row
 * and resets per-item state. HandleColumns prepares an item's metadata from defaults, the
 * migration row, the source item and special properties, then settles author, version and approval
 * details. The UpdateMetadata overloads and UpdateListItem save directly or through _rpcHandler,
 * depending on _useRpcUpdate and the server version, and report through shared status fields.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;

using XPC = Pelvera.XPlica.Exporting.Constants;
using XPMetadata = Pelvera.XPlica.Metadata;

using Pelvera.XPlica;
using Pelvera.XPlica.Data;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Util;
using Pelvera.XPlica.Logs;
using Pelvera.XPlica.Utilities;
using Pelvera.XPlica.Windows;
using Pelvera.XPlica.Windows.Exporting;

using SP = Pelvera.SharePoint.Remoting;

using XPFormUtilityHandler = Pelvera.XPlica.Windows.Utilities.FormUtilityHandler;

namespace Pelvera.XPlica.Exporting
{
	public partial class XPlicaDocumentLibraryManagement : XPlicaItemLibraryManagement, IObject
	{
		/// <summary>
		/// Private Import Files from Offline and FileSystem
		/// </summary>
		/// <param name="strFilePath">strFilePath</param>
		/// <param name="spFolder">spFolder</param>
		/// <param name="sngSize">sngSize</param>
		/// <param name="spImportListItem">spImportListItem</param>
		/// <param name="spReplaceFolder">spReplaceFolder</param>
		/// <returns>(void)</returns>
		private void ImportFiles(string strFilePath, SP.SPFolder spFolder, double sngSize, ref SP.SPListItem spImportListItem, ref SP.SPFolder spReplaceFolder)
		{
			// _updateResult becomes -10 when the update was aborted, 1 after a successful save, 2
			// when updates are not allowed, and -7 when an exception escapes. UpdateListItem sets
			// -800 itself on a failed save.
			bool isUpdated = false;

			// A path rejected by FileSystem_AddFilter imports nothing and only sets dontLog. A
			// false result from FileSystem_ImportFile skips the whole block below, including the
			// status row.
			if (this.FileSystem_AddFilter(spImportListItem, strFilePath, sngSize))
			{
				if (this.FileSystem_ImportFile(spImportListItem, sngSize))
				{
					try
					{
						if (_isUpdateAllowed)
						{
							if (_isUpdateAborted)
							{
								_updateResult = -10;
								_processInformation = Resources.ItemUpdateAborted;
							}
							else
							{
								try
								{
									// UpdateListItem also sets _processInformation and
									// _exceptionInformation for both outcomes.
									isUpdated = this.UpdateListItem(spImportListItem, out _itemVersion, out _itemSize);

									// A failed save keeps the status and error text that
									// UpdateListItem set; the finally blocks still run.
									if (!isUpdated)
									{
										return;
									}

									// Cleared after a successful save so that only the detail
									// sections appended in the outer finally end up in the status
									// text.
									_exceptionInformation = "";

									if (isUpdated && this.ImportProfile.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.Overwrite)
									{
										_processInformation = Resources.ItemOverwritten;
									}
									else
									{
										// With RPC updates, the renamed item's folder is looked up
										// as the parent folder URL plus the separator plus
										// _newItemName, and returned to the caller through
										// spReplaceFolder.
										if (_useRpcUpdate)
										{
											spReplaceFolder = this.RemoteSPList.GetFolder(spFolder.FolderUrl + Constants.XPC.URL_SEPARATOR + _newItemName);
										}
										_processInformation = Resources.ItemUpdated;
									}

									_targetLocation = spImportListItem.ParentFolder.AbsoluteUrl;
									_updateResult = 1;
									_updateRowIndicator += gotoFullFileListView;
									this.totalImportFilesSucceded++;
								}
								catch (Exception objException)
								{
									isUpdated = false;
									_updateResult = -7;
									_exceptionInformation = objException.Message;
									_processInformation = Resources.ItemUpdateFailed;
									ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.UpdateItemErrorLog, objException.Message);
								}
								finally
								{
									spImportListItem.ResetStatus();
									_itemVersion = spImportListItem.Version.ToString();
								}
							}
						}
						else
						{
							isUpdated = false;
							_updateResult = 2;
							_processInformation = Resources.ItemSkipped;
							this.totalImportFilesSkipped++;
						}
					}
					catch (Exception objException)
					{
						isUpdated = false;
						_updateResult = -7;
						_exceptionInformation = objException.Message;
						_processInformation = Resources.ItemUpdateFailed;
						ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.ImportItemErrorLog, objException.Message);
					}
					finally
					{
						// Runs for every file that reached this point, whether it was skipped,
						// aborted, failed or saved, so the size total and status row cover all of
						// them.
						_totalImportedSize += sngSize;

						if (this.logMetadataSeperate)
						{
							// The metadata header is written once per instance, and only once an
							// item actually had a migration row.
							if (!_metadataHeaderLogged && _hasMetadataRow)
							{
								_metadataHeaderLogged = true;
								LogMetadataHeader();
							}

							// When the existing text does not end with SENTENCE_END, a separator
							// is added first so each appended section reads as its own sentence.
							if (_exceptionInformation != String.Empty && !_exceptionInformation.EndsWith(Constants.XPC.SENTENCE_END))
							{
								_exceptionInformation += Constants.XPC.SENTENCE_SEPARATOR;
							}

							_exceptionInformation = _exceptionInformation + Resources.MetadataDetailsHeader + _metadataDetails;
							UpdateMetadataRowDetails(_metadataRow, _metadataDetails);
						}

						if (_hasPropertyDetails)
						{
							if (_exceptionInformation != String.Empty && !_exceptionInformation.EndsWith(Constants.XPC.SENTENCE_END))
							{
								_exceptionInformation += Constants.XPC.SENTENCE_SEPARATOR;
							}

							_exceptionInformation = _exceptionInformation + Resources.PropertyDetailsHeader + _propertyDetails;
						}

						if (_approvalDetails != "")
						{
							_exceptionInformation = ConcateCompiledValue(_exceptionInformation, Resources.ApprovalStatusHeader + _approvalDetails);
						}

						// Only positive results are marked with warnings, and only when some
						// detail text remains after trimming.
						if (_updateResult > 0 && _exceptionInformation.Trim() != String.Empty)
						{
							_processInformation += Resources.WithWarnings;
						}

						// The status row is written from the current fields before
						// ResetItemDetails runs for the next item.
						UpdateStatusRow();
						ResetItemDetails();
					}
				}
			}
			else //not filter through file name exclusion
			{
				dontLog = true;
			}
		}

		/// <summary>
		/// Only the first matching migration row is used. An existing item that is not a new
		/// version has its metadata cleared first when the profile overwrites files or overwrites
		/// files checked out by a user. Without a row but with a migration table present, separate
		/// logging is turned on for SharePoint sources or when the profile logs missing metadata.
		/// </summary>
		private void HandleColumns(SP.SPListItem spImportListItem, string strFilePath)
		{
			DataRow[] metadataRows = null;

			_sourceItemReference = "";

			metadataRows = GetMetadataRows(strFilePath);

			if (spImportListItem.Exists && !_isNewVersion)
			{
				if (this.ImportProfile.FileOptions.Option == Model.FileOptions.ExistingFileSettingsOptions.Overwrite || this.ImportProfile.FileOptions.UserCheckedOutAction == Model.FileOptions.CheckedOutUserOptions.Overwrite)
				{
					spImportListItem.ClearMetadata();
				}
			}

			if (metadataRows != null && metadataRows.Length != 0)
			{
				_hasMetadataRow = true;
				_metadataRow = metadataRows[0];
			}
			else if (this.XPlicaMigrationTable != null)
			{
				_hasMetadataRow = false;
				if (_isSharePointSource || this.ImportProfile.Lookup.LogMissingMetadata)
				{
					this.logMetadataSeperate = true;
				}
			}

			// Defaults go on before row, source and special-property values, so those later values
			// are set after them.
			ApplyDefaultValues(spImportListItem);

			if (_hasMetadataRow && _metadataRow != null)
			{
				_metadataDetails = AddMetadataFromRow(spImportListItem, _metadataRow, out _hasMetadataErrors);
				this.logMetadataSeperate = this.logMetadataSeperate || _metadataDetails != String.Empty;
			}

			// Each source's detail text is appended, and logMetadataSeperate stays true once any
			// text has appeared.
			_metadataDetails = ConcateCompiledValue(_metadataDetails, AddSourceMetadata(spImportListItem, ref _hasMetadataErrors));
			this.logMetadataSeperate = this.logMetadataSeperate || _metadataDetails != String.Empty;

			_metadataDetails = ConcateCompiledValue(_metadataDetails, AddSpecialPropertyValues(spImportListItem, ref _hasMetadataErrors));
			this.logMetadataSeperate = this.logMetadataSeperate || _metadataDetails != String.Empty;

			if (metadataRows != null && metadataRows.Length != 0 && !String.IsNullOrEmpty(_referenceColumnName))
			{
				// A DBNull reference cell gives an empty reference rather than the text of DBNull.
				_sourceItemReference = DBNull.Value.Equals(_metadataRow[_referenceColumnName]) ? "" : _metadataRow[_referenceColumnName].ToString();
			}

			ApplyAuthorDetails(spImportListItem);
			ApplyVersionDetails();

			_approvalDetails = "";
			// An approval status is chosen only when ValidateRequiredColumns returned no text.
			_approvalDetails = ValidateRequiredColumns(true);

			if (_specialProperties != null)
			{
				ApplySpecialProperties();
			}

			if (_approvalDetails == "")
			{
				string approvalStatus = "";

				// Pending sets a pending status with empty comments. SameAsSource derives details
				// from the source item's status. Any other option is cast straight to
				// SPContentApprovalStatusType, which relies on the two enums sharing numeric
				// values.
				switch (_specialProperties.MetadataSettings.FileContentApprovalStatus)
				{
					case ContentApprovalStatusOptions.Pending:
						_approvalDetails = "";
						_approvalStatus = SPContentApprovalStatusType.Pending;
						_approvalComments = "";
						break;
					case ContentApprovalStatusOptions.SameAsSource:
						_approvalDetails = GetApprovalStatusDetails(_sourceApprovalStatus, false);
						approvalStatus = GetApprovalStatusText(_approvalStatus);
						SetApprovalStatus(approvalStatus);
						break;
					default:
						_approvalDetails = "";
						_approvalStatus = (SPContentApprovalStatusType)_specialProperties.MetadataSettings.FileContentApprovalStatus;
						approvalStatus = GetApprovalStatusText(_approvalStatus);
						SetApprovalStatus(approvalStatus);
						break;
				}
			}

			if (!String.IsNullOrEmpty(_approvalDetails))
			{
				_metadataDetails = ConcateCompiledValue(_metadataDetails, _approvalDetails);
				// This is plain assignment rather than an OR, but the combined text is non-empty
				// here because _approvalDetails is.
				this.logMetadataSeperate = !String.IsNullOrEmpty(_metadataDetails);
			}

			// Any version, permission, workflow, alert or property details also force separate
			// metadata logging.
			this.logMetadataSeperate = this.logMetadataSeperate || _hasVersionDetails || _hasPermissionDetails || _hasWorkflowDetails || _hasAlertDetails || _hasPropertyDetails;

			metadataRows = null;
		}

		/// <summary>
		/// The file is checked out only when the list requires checkout and it is not already
		/// checked out. A checkout failure is logged and the save still proceeds. Only a checkout
		/// made here is undone after a failure or checked in after success. A failure sets
		/// _updateResult to -800 along with the error text.
		/// </summary>
		private bool UpdateMetadata(SP.SPFile spFile, out string fileVersion, out string fileSize)
		{
			bool success = true;
			string errorMessage = String.Empty;
			bool isCheckedOutHere = false;

			fileVersion = Constants.XPC.NOT_AVAILABLE;
			fileSize = Constants.XPC.NOT_AVAILABLE;

			try
			{
				try
				{
					if (this.RemoteSPList.RequireCheckOut)
					{
						spFile.ResetStatus();
						if (!spFile.IsCheckedOut)
						{
							isCheckedOutHere = CheckOutFile(spFile);
						}
					}
				}
				catch (Exception objException)
				{
					ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.LogMessageFormat, new object[] { Resources.CheckOutFailed, objException.Message });
				}

				// Version and size are read only after the save, so an exception leaves both at
				// NOT_AVAILABLE.
				success = spFile.UpdateMetadata();
				fileVersion = spFile.Version.ToString();
				fileSize = spFile.Size.ToString();
			}
			catch (Exception objException)
			{
				errorMessage = objException.Message;
				ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.UpdateFileMetadataErrorLog, objException.Message);
				success = false;
			}
			finally
			{
				if (!success)
				{
					try
					{
						if (isCheckedOutHere)
						{
							UndoCheckOutFile(spFile);
						}
					}
					catch (Exception objException)
					{
						ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceCheckIn, Resources.LogMessageFormat, new object[] { Resources.UndoCheckOutFailed, objException.Message });
					}

					_updateResult = -800;
					_processInformation = Resources.MetadataUpdateFailed;
					_exceptionInformation = errorMessage;
				}
				else
				{
					try
					{
						if (isCheckedOutHere)
						{
							CheckInFile(spFile);
						}
					}
					catch (Exception objException)
					{
						ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceCheckIn, Resources.LogMessageFormat, new object[] { Resources.CheckInFailed, objException.Message });
					}

					_exceptionInformation = "";
					_processInformation = Resources.FileMetadataUpdated;
				}
			}

			return success;
		}

		/// <summary>
		/// With a version family of 2 or above, GetMetadataUpdateDetails decides the path: RPC or
		/// system-column saving happens only when system columns, user columns or a non-empty
		/// update type call for it. With older servers and RPC enabled, the save and the RPC update
		/// are combined as below. Success leaves _processInformation untouched, while failure
		/// appends the error to the existing text.
		/// </summary>
		private bool UpdateMetadata(SP.SPListItem spListItem, out string itemVersion, out string itemSize)
		{
			bool success = true;
			string errorMessage = String.Empty;
			SPMetadataUpdateDetails updateDetails = null;

			itemVersion = Constants.XPC.NOT_AVAILABLE;
			itemSize = Constants.XPC.DEFAULT_ITEM_SIZE;

			try
			{
				_updateStartTime = DateTime.Now;
				_currentAction = Resources.UpdatingMetadata;
				_currentItemUrl = spListItem.AbsoluteUrl;

				if ((int)this.RemoteSPList.ParentWeb.Version.Family >= 2)
				{
					updateDetails = GetMetadataUpdateDetails(spListItem);

					if (_updateSystemColumns || _hasUserColumns || updateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
					{
						if (_useRpcUpdate)
						{
							if (spListItem.Exists)
							{
								// Existing items are updated through RPC, and new items are added
								// through it.
								_rpcHandler.UpdateExistingItem(spListItem, _updateSystemColumns, updateDetails);
							}
							else
							{
								_rpcHandler.AddNewItem(spListItem, true, updateDetails);
							}
						}
						else
						{
							// Without RPC, system columns are set on the item before the direct
							// save.
							UpdateSystemColumns(spListItem);
							success = spListItem.UpdateMetadata();
						}
					}
					else
					{
						success = spListItem.UpdateMetadata();
					}
				}
				else if (_useRpcUpdate)
				{
					if (spListItem.Exists)
					{
						// META_INFO_KEY is removed before every RPC update in this branch.
						spListItem.RemoveMetadataValue(Constants.XPC.META_INFO_KEY);
						_rpcHandler.UpdateExistingItem(spListItem, _updateSystemColumns);
					}
					else if (_hasUserColumns)
					{
						// A new item with user columns is saved directly first so that it exists;
						// its status is then reset and it is updated through RPC with system
						// columns included.
						bool isNewItem = !spListItem.Exists;
						success = spListItem.UpdateMetadata();
						if (isNewItem)
						{
							spListItem.ResetStatus();
						}
						spListItem.RemoveMetadataValue(Constants.XPC.META_INFO_KEY);
						_rpcHandler.UpdateExistingItem(spListItem, true);
					}
					else
					{
						success = spListItem.UpdateMetadata();
					}

					spListItem.ResetStatus();

					if (success)
					{
						// Lists with server template 108 or 103 get a further RPC update after a
						// successful save.
						if (this.RemoteSPList.ServerTemplate == 108 || this.RemoteSPList.ServerTemplate == 103)
						{
							spListItem.RemoveMetadataValue(Constants.XPC.META_INFO_KEY);
							_rpcHandler.UpdateExistingItem(spListItem, true);
						}
					}

					itemVersion = spListItem.Version.ToString();

					// A failure to update system columns adds warning text but does not turn
					// success false.
					if (success && !UpdateSystemColumns(spListItem))
					{
						_exceptionInformation = ConcateCompiledValue(_exceptionInformation, Resources.SystemColumnsNotUpdated);
					}
				}
				else
				{
					success = spListItem.UpdateMetadata();
				}

				_currentItemUrl = spListItem.AbsoluteUrl;

				// Permissions are copied only after a successful save of an existing item from a
				// SharePoint source, when the profile migrates permissions and the parent web's
				// version family is above 0.
				if (success && _isSharePointSource && spListItem.Exists && this.ImportProfile.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && (int)this.RemoteWeb.ParentWeb.Version.Family > 0)
				{
					MigrateItemPermissions(spListItem.ID);
				}

				itemVersion = spListItem.Version.ToString();
			}
			catch (Exception objException)
			{
				errorMessage = objException.Message;
				success = false;
			}
			finally
			{
				if (!success)
				{
					_updateResult = -800;
					_processInformation = Resources.MetadataUpdateFailed;
					_exceptionInformation = ConcateCompiledValue(_exceptionInformation, errorMessage);
				}
			}

			return success;
		}

		/// <summary>
		/// Saves an item for ImportFiles. With RPC, NEW_NAME_KEY carries _newItemName: existing
		/// items are renamed through RPC, and new items with user columns are saved and then
		/// renamed. Any other new item drops the key and is saved directly. itemSize is always
		/// returned as "". Success clears _exceptionInformation and sets the item-updated message,
		/// while failure sets -800 and replaces the text with the error.
		/// </summary>
		private bool UpdateListItem(SP.SPListItem spListItem, out string itemVersion, out string itemSize)
		{
			bool success = true;
			string errorMessage = String.Empty;

			itemVersion = Constants.XPC.NOT_AVAILABLE;
			itemSize = "";

			try
			{
				_updateStartTime = DateTime.Now;
				_currentAction = Resources.UpdatingMetadata;
				_currentItemUrl = spListItem.AbsoluteUrl;

				if (_useRpcUpdate)
				{
					spListItem.SetMetadataValue(Constants.XPC.NEW_NAME_KEY, _newItemName);

					if (spListItem.Exists)
					{
						_rpcHandler.RenameItem(spListItem, _updateSystemColumns);
					}
					else if (_hasUserColumns)
					{
						success = spListItem.UpdateMetadata();
						_rpcHandler.RenameItem(spListItem, _updateSystemColumns);
					}
					else
					{
						spListItem.RemoveMetadataValue(Constants.XPC.NEW_NAME_KEY);
						success = spListItem.UpdateMetadata();
					}
				}
				else
				{
					success = spListItem.UpdateMetadata();
				}

				// UpdateSystemColumns runs after every path, including when UpdateMetadata
				// returned false, and its result is not checked.
				UpdateSystemColumns(spListItem);

				itemVersion = spListItem.Version.ToString();

				// Unlike the list-item UpdateMetadata, this permission step does not test success
				// first.
				if (_isSharePointSource && spListItem.Exists && this.ImportProfile.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && (int)this.RemoteWeb.ParentWeb.Version.Family > 0)
				{
					MigrateItemPermissions(spListItem.ID);
				}
			}
			catch (Exception objException)
			{
				errorMessage = objException.Message;
				success = false;
			}
			finally
			{
				if (!success)
				{
					_updateResult = -800;
					_processInformation = Resources.MetadataUpdateFailed;
					_exceptionInformation = errorMessage;
				}
				else
				{
					_exceptionInformation = "";
					_processInformation = Resources.ItemMetadataUpdated;
				}
			}

			return success;
		}
	}
}
