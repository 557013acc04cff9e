/*
 * Walks a batch of source paths one row at a time, looks each one up in SharePoint and counts the
 * webs, lists and items it holds without migrating anything. Each row's counts are appended to a
 * content-count XML file, and running totals build up in the shared _entry*Count fields.
 * PrepareExportProcess and BeginExportProcess must both succeed before any row is read. Each row's
 * task type then fixes its item type and export filter before a request manager and source web are
 * built. The content-type helpers check whether a type exists by name at the destination. They
 * also walk a source type's parent chain to find the types and site columns the destination lacks,
 * and report a failure through the shared action fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.DMS;
using Pelvera.DMS.Commons;
using Pelvera.SharePoint.Client;
using Pelvera.SharePoint.Common;
using Pelvera.SharePoint.Remoting.AdminManagement;
using Pelvera.SharePoint.Remoting.AuthorizationManagement;
using Pelvera.SharePoint.Remoting.ContentManagement;
using Pelvera.SharePoint.Remoting.FarmManagement;
using Pelvera.SharePoint.Remoting.HistoryManagement;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.SearchManagement;
using Pelvera.SharePoint.Remoting.SiteManagement;
using Pelvera.SharePoint.Remoting.XPlicaManager;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Storage;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.Application.Windows;
using Pelvera.XPlica.Commons.BatchQueue;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region Inventory Process 

		/// <summary>
		/// Returns early with TaskNotStarted if the task is cancelled. Otherwise the results are
		/// left in _entryWebsCount, _entryListsCount, _entryItemsCount and the XML file.
		/// </summary>
		private void InventoryProcess()
		{
			DataRow dr = null;
			// This is the 1-based position shown in the progress UI. It advances only for rows
			// that reach the end of the loop body, so rows that are skipped or hit a caught error
			// do not move it.
			Int32 currentItemNumber = 1;
			// The totals are reset here so that each run adds to zero rather than to an earlier
			// run's counts.
			_entryWebsCount = _entryListsCount = _entryItemsCount = 0;
			if (PrepareExportProcess())
			{
				if (BeginExportProcess())
				{
					// counter is the batch page to read and always advances. exportCounter counts
					// used slots and is rolled back for rows with a blank path. Example with
					// _importSourceCount 3 where page 1 is blank: pages 0, 1, 2 and 3 are read,
					// exportCounter goes 0, 1→0, 1, 1, 2, and page 3 is treated as the last row.
					for (Int32 exportCounter = 0, counter = 0; exportCounter < _importSourceCount; exportCounter++, counter++)
					{
						dr = null;
						#region Reading Row from Export Batch

						try
						{
							// ReadPage(counter) loads one page, and only its first row is used.
							// Reimport tasks read from ReimportItems instead of ExportItems.
							if (!_isTaskReimport)
							{
								_taskSettings.ExportItems.ReadPage(counter);
								dr = _taskSettings.ExportItems.ContentTable.Rows[0];
							}
							else
							{
								_taskSettings.ReimportItems.ReadPage(counter);
								dr = _taskSettings.ReimportItems.ContentTable.Rows[0];
							}

							// For export tasks whose batch file also serves as the lookup file,
							// the lookup is moved to the same page so it stays aligned with this
							// row.
							if (_taskType.StartsWith(TaskType.Export) && _taskSettings.IsBatchFileUsedAsLookupFile)
							{
								_taskSettings.Lookup.ReadPage(counter);
							}
						}
						catch (Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Error, Constants.CONTENTDETAILSREADERROR, ex.Message);
							// A read failure leaves dr null, so the row is passed over. Its slot
							// is not rolled back, so it still counts toward _importSourceCount.
							dr = null;
						}

						#endregion
						// Cancellation is checked after every read and ends the whole process, not
						// just this row.
						if (IsTaskCancelled)
						{
							_exportResult = ExportResult.TaskNotStarted;
							return;
						}
						if (dr != null)
						{
							// When CanProceed is false the loop stops entirely instead of skipping
							// the row.
							if (!CanProceed)
								break;

							string batchColumnItemType = string.Empty;
							string itemName = string.Empty;
							string exportFilter = string.Empty;
							double webCount = 0;
							double listCount = 0;
							double itemCount = 0;

							#region "export"

							#region "get source path and destination path of the row"

							// DBNull cells become empty strings. Each path is trimmed and then
							// unescaped, so the later suffix checks and URL comparisons work on
							// the decoded text.
							_sourcePath = DBNull.Value.Equals(dr[BatchQueueConstants.SOURCECOLUMN]) ? "" : dr[BatchQueueConstants.SOURCECOLUMN].ToString();
							_sourcePath = UnescapeDataString(_sourcePath.Trim());
							_destinationPath = DBNull.Value.Equals(dr[BatchQueueConstants.DESTINATIONCOLUMN]) ? "" : dr[BatchQueueConstants.DESTINATIONCOLUMN].ToString();
							_destinationPath = UnescapeDataString(_destinationPath.Trim());

							#endregion

							#region "find out and store item type for listmanagement"

							// List-management tasks take the item type directly from the batch
							// row. The title column is optional and is only read if the table has
							// it.
							if (_taskType.StartsWith(TaskType.ListManagement) || _taskType.StartsWith(TaskType.XPlicaListManagement))
							{
								_itemType = DBNull.Value.Equals(dr[BatchQueueConstants.ITEMTYPECOLUMN]) ? "" : dr[BatchQueueConstants.ITEMTYPECOLUMN].ToString();
								if (dr.Table.Columns.IndexOf(BatchQueueConstants.TITLECOLUMN) != -1)
								{
									batchColumnItemType = (DBNull.Value.Equals(dr[BatchQueueConstants.TITLECOLUMN]) ? "" : dr[BatchQueueConstants.TITLECOLUMN].ToString());
								}
								// The export filter is the part of the title before its last
								// SLASHSTRING separator. A title without that separator leaves the
								// filter empty.
								if (batchColumnItemType.Contains(BatchQueueConstants.SLASHSTRING))
								{
									itemName = batchColumnItemType.Substring(0, batchColumnItemType.LastIndexOf(BatchQueueConstants.SLASHSTRING));
								}
								if (!string.IsNullOrEmpty(itemName))
								{
									exportFilter = itemName;
								}
							}
							else if (_taskSettings.TaskType == TaskType.Export || _taskSettings.TaskType == TaskType.ExportUsers)
							{
								// Export tasks encode the filter as a suffix on the source path,
								// and the first suffix that matches wins. The path is cut at its
								// last '*' and unescaped again, and the suffix is kept in
								// _wildCard. A path with no known suffix exports as a site with an
								// empty wildcard.
								if (_sourcePath.EndsWith(XConstants.CANCEL_WEBTRANSLIST))
								{
									exportFilter = XConstants.EXPORTFILTER_LIST;
									_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf("*")));
									_wildCard = XConstants.CANCEL_WEBTRANSLIST;
								}
								else if (_sourcePath.EndsWith(XConstants.CANCEL_WEBTRANSSITE))
								{
									exportFilter = XConstants.EXPORTFILTER_SITE;
									_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf("*")));
									_wildCard = XConstants.CANCEL_WEBTRANSSITE;
								}
								else if (_sourcePath.EndsWith(XConstants.CANCEL_WEBTRANSLISTITEM))
								{
									exportFilter = XConstants.EXPORTFILTER_WEBLISTITEM;
									_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf("*")));
									_wildCard = XConstants.CANCEL_WEBTRANSLISTITEM;
								}
								else if (_sourcePath.EndsWith(XConstants.CANCEL_LISTLISTITEM))
								{
									exportFilter = XConstants.EXPORTFILTER_LISTITEM;
									_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf("*")));
									_wildCard = XConstants.CANCEL_LISTLISTITEM;
								}
								else
								{
									exportFilter = XConstants.EXPORTFILTER_SITE;
									_wildCard = "";
								}

								ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Error, Constants.CONTENTDETAILSREADERROR, "WildCard Item Type:", _wildCard);
							}

							#endregion

							#region "Record Validation and skipping"
							// A row missing either path is skipped. exportCounter is decremented
							// so the loop's increment restores it, which leaves the slot for the
							// next non-blank row.
							if (DBNull.Value.Equals(_sourcePath) || _sourcePath == "" || DBNull.Value.Equals(_destinationPath) || _destinationPath == "")
							{
								exportCounter--;
								continue;
							}
							#endregion

							// On the row that fills the last slot, the export batch connection is
							// closed before the row is processed. A failure to close is only
							// logged.
							if (exportCounter == _importSourceCount - 1)
							{
								try
								{
									_taskSettings.ExportItems.CloseConnection();
								}
								catch (Exception ex)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.Error, Constants.CLOSING_DATASET_ERROR, ex.Message);
									dr = null;
								}
							}

							// These action fields record the row as an inventory action with its
							// source and destination.
							_actionName = XConstants.ACTIONTYPE_INVENTORY;
							_actionSource = _sourcePath;
							_actionDestination = _destinationPath;

							// Other task types do no SharePoint work here and only advance the
							// progress UI.
							if (_taskType.StartsWith(TaskType.ListManagement) || _taskType.StartsWith(TaskType.XPlicaListManagement) || _taskType.StartsWith(TaskType.Export) || _taskType.StartsWith(TaskType.ExportUsers))
							{
								TaskRunnerEventSource.OnTaskRunnerMarquee(true);
								string externalId = string.Empty;
								try
								{
									#region source sharepoint request manager creating

									// A new request manager is built for each row, and its cookies
									// are kept under _taskRunUpdationPath.
									_sourceRequestManager = new SPRequestManager(_sourceCredentials, GetRequestParity(), _sourceAuthenticationMode, _taskSettings.SourceSite.Provider, _parentWindow);
									_sourceRequestManager.CookieStorageFolderPath = (_taskRunUpdationPath);

									#endregion

									#region source sharepoint request web creating

									// externalId is filled by reference but is not used again in
									// this method. If the returned web's URL differs from the
									// source path, the path points at something inside that web,
									// as the type check below works out.
									_sourceWeb = _sourceRequestManager.GetWeb(_sourcePath, ref externalId, null);

								}
								catch (SPApplicationException ae)
								{
									#region Handling Application Exception (Removing SoapException)

									// The remarks prefer the SOAP fault detail text, then the
									// inner exception message, then the outer message. Every
									// handler logs the error and skips the row, and the row still
									// uses its slot.
									SoapException se = null;
									if (ae.InnerException != null)
									{
										if (typeof(SoapException).Equals(ae.InnerException.GetType()))
										{
											se = (SoapException)ae.InnerException;
											_actionRemarks = se.Detail.InnerText;
											if (string.IsNullOrEmpty(_actionRemarks))
											{
												_actionRemarks = ae.InnerException.Message;
											}
										}
										else
										{
											_actionRemarks = ae.InnerException.Message;
										}
										se = null;
									}
									else if (ae.Message != null)
									{
										_actionRemarks = ae.Message;
									}
									ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.ApplicationException, Constants.SHAREPOINTEXCEPTION, _actionRemarks, ae.Message);
									continue;

									#endregion
								}
								catch (SoapException se)
								{
									// When Detail is null, the exception message is used as the
									// remarks instead.
									_actionRemarks = se.Detail != null ? se.Detail.InnerText : se.Message;
									ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.SoapException, Constants.SHAREPOINTEXCEPTION, _actionRemarks, se.Message);
									continue;
								}
								catch (Exception ex)
								{
									_actionRemarks = ex.Message;
									ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.GeneralException, Constants.SHAREPOINTEXCEPTION, ex.Message);
									continue;
								}
								#endregion

								if (_taskType.StartsWith(TaskType.Export) || _taskType.StartsWith(TaskType.ExportUsers))
								{
									#region "get source sharepoint item type for export"

									// A case-insensitive URL match means the path is the web
									// itself. Otherwise the remote object type decides the item
									// type. Types not listed leave _itemType at whatever an
									// earlier row set.
									if (string.Equals(_sourceWeb.urlOfThis(), _sourcePath, StringComparison.InvariantCultureIgnoreCase))
									{
										_itemType = Constants.WEB;
									}
									else
									{
										RemoteObjectType remoteObjectType = RemoteObjectType.Unknown;
										_sourceWeb.GetItemFromSharePoint(_sourcePath, ref remoteObjectType);
										switch (remoteObjectType)
										{
											case RemoteObjectType.List:
												_itemType = Constants.LIST;
												break;
											case RemoteObjectType.ListItem:
												_itemType = Constants.LISTITEM;
												break;
											// Folders and files are both counted as FOLDER.
											case RemoteObjectType.Folder:
											case RemoteObjectType.File:
												_itemType = Constants.FOLDER;
												break;
										}
									}

									#endregion
								}

								#region "Get Web Migration"
								// Sites, subsites and webs run ExportWeb with the filter and the
								// master page and theme options, which are true only when set to
								// Migrate. The counts are then read, and the per-row values and
								// running totals come from separate Get*Count calls.
								if (_itemType == Constants.SITE || _itemType == Constants.SUBSITE || _itemType == Constants.WEB)
								{
									if (_sourceWeb != null)
									{
										_sourceWeb.ExportWeb(new ProcessStatusUpdater(false), exportFilter, (_taskSettings.WebPageOption.MasterPageOption != WebPageOptions.MasterPageOptions.Migrate ? false : true), (_taskSettings.WebPageOption.ThemeOption != WebPageOptions.ThemeOptions.Migrate ? false : true));
										webCount = _sourceWeb.GetWebsCount();
										listCount = _sourceWeb.GetListsCount();
										itemCount = _sourceWeb.GetListItemsCount();
										_entryWebsCount += _sourceWeb.GetWebsCount();
										_entryListsCount += _sourceWeb.GetListsCount();
										_entryItemsCount += _sourceWeb.GetListItemsCount();
									}
								}
								#endregion
								#region "Get List Migration"
								else if (_itemType == Constants.LIST)
								{
									// A list held from an earlier row is disposed before it is
									// replaced.
									if (_sourceList != null)
									{
										((IDisposable)_sourceList).Dispose();
										_sourceList = null;
									}
									// The list lookup gets its own request manager, which replaces
									// the one built for the web step.
									_sourceRequestManager = new SPRequestManager(_sourceCredentials, GetRequestParity(), _sourceAuthenticationMode, _taskSettings.SourceSite.Provider, _parentWindow);
									_sourceRequestManager.CookieStorageFolderPath = (_taskRunUpdationPath);
									String parentSiteID = string.Empty;
									_sourceList = GetList(_sourcePath, _sourceRequestManager, SharePointEnvironment.SourceSharePoint, ref parentSiteID);
									if (_sourceList != null)
									{
										// If PrepareListExport rejects the list, the row is
										// skipped without a count entry. A null list falls through
										// and writes zero counts.
										if (PrepareListExport(_sourceList))
										{
											// _sourceWeb is switched to the list's containing web
											// for later use.
											_sourceWeb = _sourceList.GetList_ContainedWeb();
											listCount = 1;
											itemCount = _sourceList.GetListItemsCount();
											_entryListsCount++;
											_entryItemsCount += _sourceList.GetListItemsCount();
										}
										else
										{
											continue;
										}
									}
								}
								#endregion
								#region "Get ListItem Migration"
								else if (_itemType == Constants.LISTITEM)
								{
									RemoteObjectType remoteObjectType = RemoteObjectType.Unknown;
									// Only a real list item adds to the counts: its child count
									// comes first, and the item itself adds one more when the
									// title is LISTITEMTOKEN. Example: 4 children with the token
									// gives itemCount 5.
									object t = _sourceWeb.GetItemFromSharePoint(_sourcePath, ref remoteObjectType);
									if (remoteObjectType == RemoteObjectType.ListItem)
									{
										SPListItem listItem = t as SPListItem;
										int childItemCount = 0;
										listItem.AreItemsAvailable(listItem, ref childItemCount);
										itemCount += Convert.ToDouble(childItemCount);
										_entryItemsCount += Convert.ToDouble(childItemCount);
										if (batchColumnItemType == BatchQueueConstants.LISTITEMTOKEN)
										{
											itemCount++;
											_entryItemsCount++;
										}
									}
								}
								#endregion
								#region "Get Folder Migration"
								else if (_itemType == Constants.FOLDER)
								{
									// A folder or file counts as one item, and its contents are
									// not counted.
									_entryItemsCount++;
									itemCount = 1;
								}
								#endregion
								#region "Create Count XML"
								// exportCounter is the entry index, so blank rows leave no gaps in
								// the numbering. Export tasks write an empty title, while other
								// task types pass the row's title cell.
								if (_taskType == TaskType.Export)
								{
									XMLWriter.CreateXML(string.Format(XConstants.TASK_INVENTORY_XML_FILE_PATH, _taskHistoryPath, XConstants.CONTENTCOUNT), exportCounter,
															_sourcePath, _destinationPath, 0, webCount, listCount,
															itemCount, _itemType, "");
								}
								else
								{
									XMLWriter.CreateXML(string.Format(XConstants.TASK_INVENTORY_XML_FILE_PATH, _taskHistoryPath, XConstants.CONTENTCOUNT), exportCounter,
															_sourcePath, _destinationPath, 0, webCount, listCount,
															itemCount, _itemType, (DBNull.Value.Equals(dr[BatchQueueConstants.TITLECOLUMN]) ? "" : dr[BatchQueueConstants.TITLECOLUMN].ToString()));
								}
								#endregion
							}

							// The progress display moves forward once per row that finishes the
							// body.
							UpdateRunnerUI(Constants.CALCULATINGCOUNT, currentItemNumber, UIUpdateState.Calculation);
							currentItemNumber++;
							#endregion
						}
					}
				}
			}
		}
		#endregion

		#region "Content Type Hierarchy"
		/// <summary>
		/// Verifies whether the content type is available on the destination list or web
		/// </summary>
		private bool IsContentTypeAvailable(SPContentType ct, ref bool isSite)
		{
			ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CONTENTTYPE_AVAINLIST_CHECK_,
													ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

			// Matching is by name only. When a destination list is set, isSite becomes false and
			// the list is checked before its containing web. Otherwise isSite becomes true and
			// only _destinationWeb is checked.
			if (_destinationList != null)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.DESTI_LIST_NOT_NULL,
														ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

				isSite = false;

				if (_destinationList.GetContentType(ct.Name) != null)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CLT_FOUND_DESTI_LIST,
														ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

					return true;
				}
				else if (_destinationList.GetList_ContainedWeb().GetContentType(ct.Name) != null)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CLT_FOUND_DESTI_PARENT_WEB,
														ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

					return true;
				}
				else
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CT_AVAIL_CHECK_ERROR_MSG,
													ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);
					return false;
				}
			}
			else
			{
				isSite = true;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.DESTI_LIST_NULL,
														ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

				if (_destinationWeb.GetContentType(ct.Name) != null)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CLT_FOUND_DESTI_WEB,
														ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

					return true;
				}
				else
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.CourseOfExecution, Constants.CT_AVAIL_CHECK_RETURN,
													ct.Name, ct.Id, ct.IsSiteContentType, ct.SiteId, ct.WebId);

					return false;
				}
			}
		}

		/// <summary>
		/// Returns the source type's ancestors that are missing from the destination web by name,
		/// ordered from the top ancestor down. If the site columns are not replicated it records a
		/// failed action, sets _canProceedItemMigration to false and returns null, so callers must
		/// check for null.
		/// </summary>
		private List<SPContentType> GetContentTypeHierarchy(SPContentType ct)
		{
			List<SPContentType> returnValue = new List<SPContentType>();
			SPContentType contentType = null;
			// If the parent has the same name as ct, the walk starts at the parent. A type with no
			// parent leaves contentType null, so the result is an empty list when the columns are
			// replicated.
			if (ct.GetParent() != null)
			{
				if (ct.Name == ct.GetParent().Name)
				{
					contentType = ct.GetParent();
				}
				else
				{
					contentType = ct;
				}
			}
			// The walk climbs the chain and stops at the first type the destination web already
			// has. Example: Contract→Document→Item with Item present gives Contract then Document,
			// which the reverse turns into Document, Contract.
			while (contentType != null && _destinationWeb.GetContentType(contentType.Name) == null)
			{
				foreach (String strContentTypeFieldid in contentType.FieldIds)
				{
					Guid fieldId = new Guid(strContentTypeFieldid);
					if (_sourceWeb.FieldCollection().Item(fieldId) != null)
					{
						// Each source field is added only once, keyed by id, even when several
						// types in the chain share it.
						if (_unresolvedSiteColumns.Cast<SPColumnData>().Where(f => f.GetId() == _sourceWeb.FieldCollection().Item(fieldId).GetId()).Count() == 0)
						{
							_unresolvedSiteColumns.Add(_sourceWeb.FieldCollection().Item(fieldId));
						}
					}
				}
				returnValue.Add(contentType);
				if (contentType.GetParent() == null)
				{
					break;
				}
				contentType = contentType.GetParent();
			}
			returnValue.Reverse();

			// The unresolved columns are gathered before this call and cleared right after it, so
			// every call starts with an empty set.
			WebDetailsCache(_taskSettings, _x64updater, false);
			_unresolvedSiteColumns.Clear();

			if (_webDetailsCache.IsSourceSiteColumnReplicated)
			{
				return returnValue;
			}
			else
			{
				_actionResult = -1;
				_actionSourceItemName = ct.Name;
				_actionSourceFileVersion = "";
				_actionDestinationItemName = "";
				_actionDestinationFileVersion = "";
				_actionStatus = XConstants.ACTIONSTATUS_FAILURE + ct.Name + XConstants.NOTFOUND;
				_actionRemarks = Constants.SECONDARYPARENTNOTFOUND;
				TrackImportProcess();
				_canProceedItemMigration = false;
				return null;
			}
		}

		/// <summary>
		/// Follows the same steps as GetContentTypeHierarchy: the same start rule, the walk up the
		/// chain checked against _destinationWeb, column collection and null return on failure.
		/// </summary>
		private List<SPContentType> GetWebContentTypeHierarchy(SPContentType ct)
		{
			List<SPContentType> returnValue = new List<SPContentType>();
			SPContentType contentType = null;
			if (ct.GetParent() != null)
			{
				if (ct.Name == ct.GetParent().Name)
				{
					contentType = ct.GetParent();
				}
				else
				{
					contentType = ct;
				}
			}
			while (contentType != null && _destinationWeb.GetContentType(contentType.Name) == null)
			{
				foreach (String strContentTypeFieldid in contentType.FieldIds)
				{
					Guid fieldId = new Guid(strContentTypeFieldid);
					if (_sourceWeb.FieldCollection().Item(fieldId) != null)
					{
						if (_unresolvedSiteColumns.Cast<SPColumnData>().Where(f => f.GetId() == _sourceWeb.FieldCollection().Item(fieldId).GetId()).Count() == 0)
						{
							_unresolvedSiteColumns.Add(_sourceWeb.FieldCollection().Item(fieldId));
						}
					}
				}
				returnValue.Add(contentType);
				if (contentType.GetParent() == null)
				{
					break;
				}
				// Moving to the parent keeps the climb going until a type exists at the
				// destination or the chain ends.
				contentType = contentType.GetParent();
			}
			returnValue.Reverse();

			WebDetailsCache(_taskSettings, _x64updater, false);
			_unresolvedSiteColumns.Clear();

			if (_webDetailsCache.IsSourceSiteColumnReplicated)
			{
				return returnValue;
			}
			else
			{
				_actionResult = -1;
				_actionSourceItemName = ct.Name;
				_actionSourceFileVersion = "";
				_actionDestinationItemName = "";
				_actionDestinationFileVersion = "";
				_actionStatus = XConstants.ACTIONSTATUS_FAILURE + ct.Name + XConstants.NOTFOUND;
				_actionRemarks = Constants.SECONDARYPARENTNOTFOUND;
				TrackImportProcess();
				_canProceedItemMigration = false;
				return null;
			}
		}

		#endregion
	}
}
