/*
 * Runs one migration task row by row: each row of the export or reimport sheet gives a source
 * path, a destination path and optional per-row options. The source and destination are then
 * resolved to a SharePoint list or web through fresh request managers. Depending on what was
 * found, a whole web is migrated (creating or reusing the destination site), a folder inside a
 * list is exported, or a single list is processed together with its navigation. Almost all working
 * state lives in class fields shared with the other partial files. Per-row collections are
 * recreated at the top of each iteration, and the results of a row are reported through the Track*
 * calls. After the loop, deferred self-lookups and web parts are processed, EndExportProcess runs,
 * and any open readers are closed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Web;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica.Exporting.authenticationservice;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.MOSS;
using Pelvera.XPlica.Exporting.publishedLinkService;
using Pelvera.XPlica.Exporting.RuleGeneratorService14;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using ListItem = Pelvera.SharePoint.Remoting.SPListItem;
using Folder = Pelvera.SharePoint.Remoting.SPFolder;
using Web = Pelvera.SharePoint.Remoting.SPWeb;
using List = RemoteSiteModel.SiteList;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	/// <summary>
	/// Implements <see cref="Pelvera.DMS.ITaskRunner"/>.
	/// <para> This class provides features to
	/// 1. start a DMS Task and
	/// 2. tracks the status of the Task
	/// </para>
	/// </summary>
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		/// <summary>
		/// Returns nothing and reports only through tracking fields and Track* calls. If
		/// PrepareExportProcess or BeginExportProcess fails, the row loop is skipped, but the
		/// close-out section still runs: delayed lookups, web parts, EndExportProcess and closing
		/// the readers.
		/// </summary>
		internal override void ExportProcess()
		{
			// These are compared with each row's paths to decide whether the source and
			// destination must be resolved again. They start empty and are set back to empty on
			// several skip paths, and while either one is empty the matching resolution block
			// runs.
			string _CurrentItemSourcePath = string.Empty,
				   _CurrentItemDestinationPath = string.Empty;
			// Holds the wildcard keyword. Import rows read it from the WildCard column, and
			// SharePoint-to-file-system rows derive it from the suffix of the source path. It is
			// declared outside the loop, so a row without the WildCard column keeps the previous
			// row's value; the value is finally passed to GetTraversalOptions.
			string _global = string.Empty;

			// These are filled from the AuthenticationMode, Port and CreateTopSite columns
			// respectively. Because they live outside the loop, a value read on an earlier row
			// stays in effect for later rows whose sheet lacks that column.
			string _global_navigation_elements = string.Empty,
				_current_navigation_elements = string.Empty,
				_create_top_level_site = string.Empty;

			_userIdContainer = new Dictionary<string, string>();

			DataRow _row = null;

			// The && short-circuits, so BeginExportProcess is called only after
			// PrepareExportProcess has returned true.
			if (PrepareExportProcess() && BeginExportProcess())
			{
				// This is the row total used as the denominator for overall progress. Rows with an
				// empty source or destination are not counted against it (see the decrement
				// further down).
				_overallItemsToProcess = (ulong)_importSourceCount;
				_productBufferingSettings = ProductBufferingSettings.CreateInstance();

				// The template lists start empty for the whole run. A row replaces them only when
				// its destination or source web is known, so a row without a web sees the
				// templates left by an earlier row.
				_targetWebTemplates = new List<WebTemplate>();
				_sourceWebTemplates = new List<WebTemplate>();
				_sourceListTemplates = new List<ListTemplate>();
				_targetListTemplates = new List<ListTemplate>();
				_unresolvedSiteColumns = new List<SiteColumn>();
				_workSpaceDetails = new List<WorkSpaceDetails>();
				_webPartsToRetry = new List<WebpartInfo>(); // ChartWebPart Types to Retry
				// Runs once per task, before any row is read.
				LoadListWithoutContentTypes();

				// There are two counters. _indexvalue bounds the loop, while _rowindex picks the
				// page that is read. They drift apart when a row with an empty path decrements
				// _indexvalue, so that row does not use up a slot. Example: with
				// _importSourceCount 3 and an empty second row, pages 0 to 3 are read and three
				// non-empty rows are migrated.
				int _indexvalue = 0;
				int _rowindex = 0;
				for (; _indexvalue < _importSourceCount; _indexvalue++, _rowindex++)
				{
					// Cleared first so that a failed read leaves the row null and the row is
					// skipped, instead of the previous row being processed again.
					_row = null;
					ClearProcessedItemsCount();
					_index = _indexvalue;
					try
					{
						if (!_isTaskReimport)
						{
							// Each page is expected to hold exactly one row, so Rows[0] is the row
							// for this index. Reimport runs read from the reimport sheet instead.
							_taskSettings.ExportItems.ReadPage(_rowindex);
							_row = _taskSettings.ExportItems.ContentTable.Rows[0];
						}
						else
						{
							_taskSettings.ReimportItems.ReadPage(_rowindex);
							_row = _taskSettings.ReimportItems.ContentTable.Rows[0];
						}

						// take only one row of the lookup file
						if (_taskType == TaskTypes.FileSystemToSharePoint && _taskSettings.IsBatchFileUsedAsLookupFile
							|| _taskType == TaskTypes.SharePointToFileSystem && _taskSettings.IsBatchFileUsedAsLookupFile)
						{
							// The metadata table is refilled with the lookup row at the same
							// index, so metadata lines up with the export row being processed. The
							// values are copied through ItemArray because a DataRow cannot be
							// added to a second table.
							_taskSettings.Lookup.ReadPage(_rowindex);
							_metadataTable.Rows.Clear();

							DataRow newRow = _metadataTable.NewRow();
							newRow.ItemArray = _taskSettings.Lookup.ContentTable.Rows[0].ItemArray;
							_metadataTable.Rows.Add(newRow);
						}
					}
					catch (Exception e)
					{
						// A read failure, including running past the last page, is logged and the
						// row is treated as missing. The loop then moves on rather than stopping.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection, ConstLogVariable, e.Message);
						_row = null;
					}

					// Per-row flags and handler collections are recreated here so nothing carries
					// over from the previous row. A consequence is that the self-lookup handlers
					// processed after the loop are only those gathered by the last row.
					isDataTableConditionCheckNeeded = false;
					_isListCreatedByXPlica = false;
					_isSiteLevelMigration = false;
					_isSiteCreatedByXPlica = false;
					_topLinkNodes = new Dictionary<string, List<NavigationNode>>();
					_quickLaunchNodes = new Dictionary<string, List<NavigationNode>>();
					_requiredFieldHandler = new List<string>();
					_selfLookupHandler = new List<SelfLookupHandler>();
					_sitesCreatedByXPlica = new List<string>();
					_nonCurrentItemHandler = new List<RelatedIssueHandler>();
					_issueListHandler = new List<RelatedIssueHandler>();
					// A cancellation that arrives before the first row marks the whole task as not
					// started. Later cancellations are seen through CanProceed or through the
					// export result at the end of a row.
					if (IsTaskCancelled && _index == 0)
					{
						_exportResult = ExportResult.TaskNotStarted;
						break;
					}

					// A null row (failed read) is skipped without any tracking entry.
					if (_row != null)
					{
						#region ValidateSource
						// Leaving the loop here still runs the close-out section below.
						if (!CanProceed)
						{
							break;
						}
						// Per-row progress restarts at 0 of 1. The row is only counted in overall
						// progress once it completes, where _canIncludeInOverallProgress is set
						// back to true.
						ProcessIndexMax = 1;
						ProcessIndex = 0;
						_canIncludeInOverallProgress = false;
						//PPC-3278 --Start
						if (_isTaskReimport)
						{
							// Reimport rows carry the index of their original row. The value is
							// trimmed, unescaped and parsed as Int16 so that earlier actions for
							// that row can be found through GetReimportActivityRow.
							string _source_index = System.DBNull.Value.Equals(_row[ReimportTableColumnConstants.Index])
													? ""
													: _row[ReimportTableColumnConstants.Index].ToString();
							_source_index = UnescapeDataString(_source_index.Trim());
							_sourceIndex = Convert.ToInt16(_source_index);
						}
						else
						{
							// In a normal run the source index is simply the loop position.
							_sourceIndex = _index;
						}

						//PPC-3278 --End
						_sourcePath = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Source]) ? "" : _row[ImportTableColumnConstants.Source].ToString();
						// Paths are trimmed and unescaped. A DBNull cell becomes an empty string,
						// which makes the row skip migration further down.
						_sourcePath = UnescapeDataString(_sourcePath.Trim());

						_destinationPath = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Destination]) ? "" : _row[ImportTableColumnConstants.Destination].ToString();
						_destinationPath = UnescapeDataString(_destinationPath.Trim());

						// This branch covers rows that import into SharePoint. Each optional
						// column is read only when the sheet has it (IndexOf is not -1), and a
						// DBNull cell becomes an empty string.
						if (_taskSettings.TaskType == TaskTypes.FileSystemToSharePoint || _taskSettings.TaskType == TaskTypes.ListManagementToSharePoint)
						{
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.WildCard) != -1)
							{
								_global = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.WildCard]) ? "" : _row[ImportTableColumnConstants.WildCard].ToString();
							}

							// The keyword is compared without regard to case and mapped to the
							// matching pattern constant. An empty or unknown keyword clears the
							// wildcard.
							if (string.Equals(_global, XplicaConstantStrings.ConstStringWildCardItemsOnly, StringComparison.InvariantCultureIgnoreCase))
							{
								_wildCard = XplicaConstantStrings.ConstStringWildCardAsteriskExtn;
							}
							else if (string.Equals(_global, XplicaConstantStrings.ConstStringWildCardFolderOnly, StringComparison.InvariantCultureIgnoreCase))
							{
								_wildCard = XplicaConstantStrings.ConstStringWildCardAsterisk;
							}
							else if (string.Equals(_global, XplicaConstantStrings.ConstStringWildCardBoth, StringComparison.InvariantCultureIgnoreCase))
							{
								_wildCard = XplicaConstantStrings.ConstStringWildCardWC;
							}
							else
							{
								_wildCard = "";
							}

							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection, ConstLogVariable, new[] { XplicaConstantStrings.ConstStringWildCardSet, _wildCard });

							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.Password) != -1 && !(System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Password])))
							{
								string _password = _row[ImportTableColumnConstants.Password].ToString();
							}

							// The AuthenticationMode cell is stored here and later passed to
							// Convert.ToBoolean to set the replace-site or replace-list option.
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.AuthenticationMode) != -1)
							{
								_global_navigation_elements = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.AuthenticationMode]) ? "" : _row[ImportTableColumnConstants.AuthenticationMode].ToString();
							}

							// The Port cell is stored here and later compared with the Sites,
							// Lists and Libraries constants to choose which replace option the
							// AuthenticationMode value sets.
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.Port) != -1)
							{
								_current_navigation_elements = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Port]) ? "" : _row[ImportTableColumnConstants.Port].ToString();
							}

							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.Username) != -1 && !(System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Username])))
							{
								string _username = _row[ImportTableColumnConstants.Username].ToString();
							}

							// The value is applied only when it is non-empty, through
							// Convert.ToBoolean, which accepts "True" or "False" in any case.
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.CreateTopSite) != -1)
							{
								_create_top_level_site = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.CreateTopSite]) ? "" : _row[ImportTableColumnConstants.CreateTopSite].ToString();
							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.SiteTemplate) != -1)
							{
								//used in online task run command line to pass the site template name (XPLICA-3745)
								_siteTemplateName = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.SiteTemplate]) ? "" : _row[ImportTableColumnConstants.SiteTemplate].ToString();
							}

							if (!string.IsNullOrEmpty(_create_top_level_site))
							{
								// This writes into the shared task settings, so it stays in force
								// for later rows that leave CreateTopSite empty.
								_taskSettings.SiteOptions.CreateTopLevelSite = Convert.ToBoolean(_create_top_level_site);
							}
							//XPLICA-2673
							if (_taskSettings.RuleSettings != null && _taskSettings.RuleSettings.Filters.Count > 0)
							{
								// The first filter whose source and target match this row's raw
								// cells (current culture, case ignored) copies all of its rule
								// sets into the task settings. Example: a filter with source "A"
								// matches a cell "a". If no filter matches, the rule settings from
								// before stay in force.
								foreach (var rulePair in _taskSettings.RuleSettings.Filters)
								{
									if (String.Equals(rulePair.source, _row[ImportTableColumnConstants.Source].ToString(), StringComparison.CurrentCultureIgnoreCase)
										&& String.Equals(rulePair.target, _row[ImportTableColumnConstants.Destination].ToString(), StringComparison.CurrentCultureIgnoreCase))
									{
										_taskSettings.ItemRuleSettings = rulePair.ItemRuleSettings;
										_taskSettings.ItemMetadataRules = rulePair.ItemMetadataRules;
										_taskSettings.FolderRuleSettings = rulePair.FolderRuleSettings;
										_taskSettings.FolderMetadataRules = rulePair.FolderMetadataRules;
										_taskSettings.ListRuleSettings = rulePair.ListRuleSettings;
										_taskSettings.ListMetadataRules = rulePair.ListMetadataRules;
										_taskSettings.WebRuleSettings = rulePair.WebRuleSettings;
										_taskSettings.WebMetadataRules = rulePair.WebMetadataRules;
										_taskSettings.IsBasicFilter = rulePair.IsBasicFilter;
										break;
									}
								}
								// This test runs whether or not a filter matched, using whatever
								// rule settings are current. It builds the metadata rule table
								// when any of the web, list, folder or item levels applies a
								// migration condition.
								if (_taskSettings.WebRuleSettings.ApplyMigrationCondition
									|| _taskSettings.ListRuleSettings.ApplyMigrationCondition
									|| _taskSettings.FolderRuleSettings.ApplyMigrationCondition
									|| _taskSettings.ItemRuleSettings.ApplyMigrationCondition)
								{
									PrepareMetadataRuleTableStructure();
								}

							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.LookupFile) != -1)
							{
								// This row names its own lookup file. Lookup settings are replaced
								// with the row's file, sheet and formats before BeginExportProcess
								// is called again with them.
								_taskSettings.Lookup.MetadataOption = Model.MetadataOptions.ImportAll;
								_taskSettings.Lookup.MetadataFile = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.LookupFile]) ? "" : _row[ImportTableColumnConstants.LookupFile].ToString();
								_taskSettings.Lookup.MetadataSheet = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.LookupSheetName]) ? "" : _row[ImportTableColumnConstants.LookupSheetName].ToString();
								_taskSettings.Lookup.SheetName = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.LookupSheetName]) ? "" : _row[ImportTableColumnConstants.LookupSheetName].ToString();
								_taskSettings.Lookup.DateFormat = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.LookupDateFormat]) ? "" : _row[ImportTableColumnConstants.LookupDateFormat].ToString();
								_taskSettings.Lookup.TimeFormat = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.LookupTimeFormat]) ? "" : _row[ImportTableColumnConstants.LookupTimeFormat].ToString();
								// The reference date and time formats count as "no explicit
								// format" and are stored as empty strings.
								_taskSettings.Lookup.DateFormat = _taskSettings.Lookup.DateFormat == XplicaConstantStrings.ConstStringRefDateFormat ? "" : _taskSettings.Lookup.DateFormat;
								_taskSettings.Lookup.TimeFormat = _taskSettings.Lookup.TimeFormat == XplicaConstantStrings.ConstStringRefTimeFormat ? "" : _taskSettings.Lookup.TimeFormat;
								BeginExportProcess();
							}

							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.UpdateTemplate) != -1)
							{
								// TryParse leaves _updateTemplate false when the cell is empty,
								// DBNull or not a boolean.
								bool.TryParse(System.DBNull.Value.Equals(_row[ImportTableColumnConstants.UpdateTemplate])
								? "" : _row[ImportTableColumnConstants.UpdateTemplate].ToString(), out _updateTemplate);
							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.AdminSiteURL) != -1)
							{
								// The admin centre URL is passed to CreateSPOSubSite when the
								// destination site has to be created.
								_adminCenterURL = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.AdminSiteURL]) ? "" : _row[ImportTableColumnConstants.AdminSiteURL].ToString();
							}
						}
						else if (_taskSettings.TaskType == TaskTypes.SharePointToFileSystem || _taskSettings.TaskType == TaskTypes.SharePointToListManagement)
						{
							// For SharePoint-to-file-system rows the wildcard is a suffix of the
							// source path. The text from the last hyphen constant onward is cut
							// off, the rest is unescaped again, and _global and _wildCard are set
							// to match the suffix. Example: "site/lib-" followed by the items-only
							// suffix leaves "site/lib" with the items-only keyword.
							if (_sourcePath.EndsWith(XplicaConstantStrings.ConstStringWildCardAsterisk))
							{
								_global = XplicaConstantStrings.ConstStringWildCardBoth;
								_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf(Constants.ConstChar_Hypen)));
								_wildCard = XplicaConstantStrings.ConstStringWildCardAsterisk;
							}
							else if (_sourcePath.EndsWith(XplicaConstantStrings.ConstStringWildCardAsteriskExtn))
							{
								_global = XplicaConstantStrings.ConstStringWildCardItemsOnly;
								_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf(Constants.ConstChar_Hypen)));
								_wildCard = XplicaConstantStrings.ConstStringWildCardAsteriskExtn;
							}
							else if (_sourcePath.EndsWith(XplicaConstantStrings.ConstStringWildCardWC))
							{
								_global = XplicaConstantStrings.ConstStringWildCardBoth;
								_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf(Constants.ConstChar_Hypen)));
								_wildCard = XplicaConstantStrings.ConstStringWildCardWC;
							}
							else if (_sourcePath.EndsWith(XplicaConstantStrings.ConstStringWildCardFolderOnly))
							{
								_global = XplicaConstantStrings.ConstStringWildCardFolderOnly;
								_sourcePath = UnescapeDataString(_sourcePath.Substring(0, _sourcePath.LastIndexOf(Constants.ConstChar_Hypen)));
								_wildCard = XplicaConstantStrings.ConstStringWildCardFolderOnly;
							}
							else
							{
								// A path with no suffix counts as both items and folders, with no
								// wildcard pattern.
								_global = XplicaConstantStrings.ConstStringWildCardBoth;
								_wildCard = "";
							}

							ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection, ConstLogVariable, new[] { XplicaConstantStrings.ConstStringWildCardSetForSPToFS, _wildCard });
						}

						//Getting existing replace options from taskoption table for these migration
						GetExistingOptions(!_isRedo ? XplicaConstantStrings.ConstStringReplace : XplicaConstantStrings.ConstStringMerge);

						//Getting Traversal options from taskoption table for these migration
						GetTraversalOptions(_global);

						// This applies only to non-incremental runs whose row gave a Port value.
						// Sites sets ReplaceAvailableSite and Lists or Libraries sets
						// ReplaceAvailableList. When the flag is true, the replace options are
						// loaded again, overriding the merge options that a redo run loaded just
						// before.
						if (!string.IsNullOrEmpty(_current_navigation_elements) && !_isIncrement)
						{
							if (_current_navigation_elements == XplicaConstantStrings.ConstStringSites)
							{
								_taskSettings.SiteOptions.ReplaceAvailableSite = Convert.ToBoolean(_global_navigation_elements);
								if (_taskSettings.SiteOptions.ReplaceAvailableSite)
								{
									GetExistingOptions(XplicaConstantStrings.ConstStringReplace);
								}
							}
							else if (_current_navigation_elements == XplicaConstantStrings.ConstStringLists || _current_navigation_elements == XplicaConstantStrings.ConstStringLibraries)
							{
								_taskSettings.SiteOptions.ReplaceAvailableList = Convert.ToBoolean(_global_navigation_elements);
								if (_taskSettings.SiteOptions.ReplaceAvailableList)
								{
									GetExistingOptions(XplicaConstantStrings.ConstStringReplace);
								}
							}
						}

						//Getting folder path and folder name
						if (_taskType == TaskTypes.SharePointToFileSystem || _taskType == TaskTypes.SharePointToListManagement)
						{
							// For exports to the file system, the optional FolderPath and
							// FolderName cells (empty when absent) configure folder handling
							// through GetFolderOptions.
							string folderPath = "";
							string folderName = "";
							if (_row.Table.Columns.IndexOf(ExportTableColumnConstants.FolderPath) != -1)
							{
								folderPath = System.DBNull.Value.Equals(_row[ExportTableColumnConstants.FolderPath]) ? "" : _row[ExportTableColumnConstants.FolderPath].ToString();
							}
							if (_row.Table.Columns.IndexOf(ExportTableColumnConstants.FolderName) != -1)
							{
								folderName = System.DBNull.Value.Equals(_row[ExportTableColumnConstants.FolderName]) ? "" : _row[ExportTableColumnConstants.FolderName].ToString();
							}
							GetFolderOptions(folderPath, folderName);
						}
						// This read runs for every task type, so rows of any direction that carry
						// these columns set _updateTemplate and _adminCenterURL.
						if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.UpdateTemplate) != -1)
						{
							bool.TryParse(System.DBNull.Value.Equals(_row[ImportTableColumnConstants.UpdateTemplate])
							? "" : _row[ImportTableColumnConstants.UpdateTemplate].ToString(), out _updateTemplate);
						}
						if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.AdminSiteURL) != -1)
						{
							_adminCenterURL = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.AdminSiteURL]) ? "" : _row[ImportTableColumnConstants.AdminSiteURL].ToString();
						}
						// Cleared for every row so that a rename or target folder given on one row
						// is not reused. Only import-direction rows fill them. An empty _newName
						// makes later lookups fall back to the source display name.
						_newFolder = string.Empty;
						_newName = string.Empty;
						_attachmentColumn = _taskSettings.AttachmentSettings.AttachmentColumn;
						if (_taskType == TaskTypes.FileSystemToSharePoint || _taskType == TaskTypes.ListManagementToSharePoint)
						{
							//XPLICA-6848
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.Folder) != -1)
							{
								_newFolder = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Folder]) ? "" : _row[ImportTableColumnConstants.Folder].ToString();
							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.Name) != -1)
							{
								_newName = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.Name]) ? "" : _row[ImportTableColumnConstants.Name].ToString();
							}
							// When the SiteTemplate column is absent, SameAsSource is used, which
							// makes site creation copy the source web's template.
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.SiteTemplate) != -1)
							{
								_siteTemplateName = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.SiteTemplate]) ? "" : _row[ImportTableColumnConstants.SiteTemplate].ToString();
							}
							else
							{
								//XPLICA-6848,XPLICA-6621,XPLICA-6456
								_siteTemplateName = XplicaConstantStrings.ConstStringSameAsSource;
							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.UpdateTemplate) != -1)
							{
								bool.TryParse(System.DBNull.Value.Equals(_row[ImportTableColumnConstants.UpdateTemplate])
								? "" : _row[ImportTableColumnConstants.UpdateTemplate].ToString(), out _updateTemplate);
							}
							if (_row.Table.Columns.IndexOf(ImportTableColumnConstants.AdminSiteURL) != -1)
							{
								_adminCenterURL = System.DBNull.Value.Equals(_row[ImportTableColumnConstants.AdminSiteURL]) ? "" : _row[ImportTableColumnConstants.AdminSiteURL].ToString();
							}
							// In non-incremental runs that replace an existing site or list, views
							// that already exist at the destination are overwritten.
							if (!_isIncrement)
							{
								if (_taskSettings.SiteOptions.ReplaceAvailableSite || _taskSettings.SiteOptions.ReplaceAvailableList)
								{
									_taskSettings.Metadata.viewOption = Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite;
								}
							}
						}

						#endregion

						#region InitializeTaskProcessDetails
						// The action fields describe the entry that the next Track* call writes.
						// They are reset here so that values from the previous row do not appear
						// in this row's log.
						_actionSource = _sourcePath;
						_actionSourceBaseURL = _sourcePath;
						_actionDestination = _destinationPath;
						_actionDestinationBaseURL = _destinationPath;
						_actionFileSize = XplicaConstantStrings.ConstStringNone;
						_actionSourceFileVersion = XplicaConstantStrings.ConstStringNone;
						_actionDestinationFileVersion = XplicaConstantStrings.ConstStringNone;
						_actionRemarks = "";
						_actionStatus = "";
						_actionResult = 0;

						_actionInfo = string.Empty;
						_actionStatusIndex = 0; //Will be set to -1 for web / list
						UpdateRunnerUI("", UIUpdateState.Migration);
						#endregion

						// A row missing a source or destination is not migrated. Decrementing
						// _indexvalue cancels the loop's increment, so the row does not count
						// toward _importSourceCount.
						if (Convert.IsDBNull(_sourcePath) || _sourcePath == "" || Convert.IsDBNull(_destinationPath) || _destinationPath == "")
						{
							_indexvalue -= 1;
						}
						else
						{
							#region PerformImportAction
							// On the last counted row no more pages are needed, so the sheet
							// connection is closed. A close failure is logged and nulls _row, but
							// the migration of this row still continues.
							if (_index == _importSourceCount - 1)
							{
								try
								{
									if (!_isTaskReimport)
									{
										_taskSettings.ExportItems.CloseConnection();
									}
									else
									{
										_taskSettings.ReimportItems.CloseConnection();
									}
								}
								catch (Exception e)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection, Constants.ConstLifeCycle, e.Message);
									_row = null;
								}
							}
							_actionName = XplicaConstantStrings.ConstStringValidate;
							_actionSource = _sourcePath;
							_actionSourceBaseURL = _sourcePath;
							_actionDestination = _destinationPath;
							_actionDestinationBaseURL = _destinationPath;
							_actionFileSize = XplicaConstantStrings.ConstStringNone;
							_actionSourceFileVersion = XplicaConstantStrings.ConstStringNone;
							_actionDestinationFileVersion = XplicaConstantStrings.ConstStringNone;
							_actionSourceItemName = "";
							_actionDestinationItemName = "";
							UpdateRunnerUI(XplicaConstantStrings.ConstStringValidate, _index, UIUpdateState.Migration);

							// The source is resolved again when no current source path is held,
							// when the new path differs (case ignored) and is not below the
							// current one, or after _EndExportCalled. Example: if the current path
							// is ".../s" and the new one is ".../s/lib", IsLike matches ".../s*"
							// and the existing objects are kept. Otherwise the old list and web
							// are disposed first.
							if (_CurrentItemSourcePath == string.Empty
								|| (string.Compare(_CurrentItemSourcePath, _sourcePath, true, CultureInfo.InvariantCulture) != 0
									&& !StringFormat.IsLike(_sourcePath.ToLower(), _CurrentItemSourcePath.ToLower() + XplicaConstantStrings.ConstStringWildCardAsterisk))
								|| _EndExportCalled)
							{
								if (_sourceList != null)
								{
									_sourceList.Dispose();
									_sourceList = null;
								}

								if (_sourceWeb != null)
								{
									_sourceWeb.Dispose();
									_sourceWeb = null;
								}

								TaskRunnerEventSource.OnTaskRunnerMarquee(true);
								//PPC-5039
								_sourceRequestManager = new RequestManager(_sourceCredentials, GetRequestParity(), _sourceAuthenticationMode, _taskSettings.SourceSite.Provider, _parentWindow);
								_sourceRequestManager.SetADFSInformationForAuthenticationOperator(_taskRunUpdationPath);

								string _sourceutils_errorMessageList = string.Empty;

								// GetList returns the list addressed by the path, or null when the
								// path does not address a list. Any error text it reports skips
								// the row with result -700 and status Skipped.
								_sourceList = GetList(_sourcePath, _sourceRequestManager, SharePointEnvironment.SourceSharePoint, ref _sourceutils_errorMessageList);

								if (!string.IsNullOrEmpty(_sourceutils_errorMessageList))
								{
									_actionResult = -700;
									_actionRemarks = _sourceutils_errorMessageList;
									_actionStatus = XplicaConstantStrings.ConstStringSkipped;
									TrackImportProcess();
									TrackTaskProcessDetails();
									TrackListItemProcessCount();
									continue;
								}

								if (_sourceList != null)
								{
									// If PrepareListExport rejects the list, the row is logged as
									// Unavailable with result 2. Otherwise the source web is taken
									// from the list itself.
									if (!PrepareListExport(_sourceList))
									{
										_actionResult = 2;
										_actionSourceItemName = _sourceList.DisplayName;
										_actionDestinationItemName = _sourceList.DisplayName;
										_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
										TrackImportProcess();
										continue;
									}
									else
									{
										_sourceWeb = _sourceList.Web;
									}
								}
								else if (_sourceWeb != null)
								{
									// With no list, the source web must sit exactly at the decoded
									// source path. A mismatch skips the row as not migrated,
									// counts it in _entryWebErrors, and clears the current source
									// path so the next row resolves again.
									if (!string.Equals(_sourceWeb.Path, HttpUtility.UrlDecode(_sourcePath.Trim()), StringComparison.InvariantCultureIgnoreCase))
									{
										_CurrentItemSourcePath = string.Empty;
										_actionResult = -700;
										_actionRemarks = XplicaConstantStrings.ConstStringMigrationNotdone;
										_actionStatus = XplicaConstantStrings.ConstStringSkipped;
										_entryWebErrors++;
										TrackImportProcess();
										TrackTaskProcessDetails();
										_actionSorceItemID = _sourceWeb.ID.ToString();
										TrackListItemProcessCount();
										continue;
									}

									// If PrepareWebExport rejects the web, the row is logged as
									// Unavailable with result 2, using the web's own path and
									// name.
									if (!PrepareWebExport(_sourceWeb))
									{
										_actionResult = 2;
										//PPC-3319 - Added Log info
										_actionSource = _sourceWeb.Path;
										_actionSourceBaseURL = _sourceWeb.Path;
										_actionSourceItemName = _sourceWeb.DisplayName;
										_actionDestinationItemName = _sourceWeb.DisplayName;
										_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
										_actionSorceItemID = _sourceWeb.ID.ToString();
										TrackImportProcess();
										continue;
									}
								}
							}

							// Cancellation is checked again after source resolution, still only
							// for the first row.
							if (IsTaskCancelled && _index == 0)
							{
								_exportResult = ExportResult.TaskNotStarted;
								break;
							}

							// The destination follows the same re-resolution rule as the source.
							// Before the old destination list is disposed, UpdateChoicesFields
							// writes the cached choice-field changes for it.
							if (_CurrentItemDestinationPath == string.Empty
								|| (string.Compare(_CurrentItemDestinationPath, _destinationPath, true, CultureInfo.InvariantCulture) != 0
									&& !StringFormat.IsLike(_destinationPath.ToLower(), _CurrentItemDestinationPath.ToLower() + XplicaConstantStrings.ConstStringWildCardAsterisk))
								|| _EndExportCalled)
							{
								if (_destinationList != null)
								{
									UpdateChoicesFields(_listCache, _destinationCredentials, false);
									_destinationList.Dispose();
									_destinationList = null;
								}

								if (_destinationWeb != null)
								{
									_destinationWeb.Dispose();
									_destinationWeb = null;
								}

								TaskRunnerEventSource.OnTaskRunnerMarquee(true);
								//PPC-5039
								_destinationRequestManager = new RequestManager(_destinationCredentials, GetRequestParity(), _destinationAuthenticationMode, _taskSettings.DestinationSite.Provider, _parentWindow);
								_destinationRequestManager.SetADFSInformationForAuthenticationOperator(_taskRunUpdationPath);

								string _destutils_errorMessageList = string.Empty;

								_destinationList = GetList(_destinationPath, _destinationRequestManager, SharePointEnvironment.DestinationSharePoint, ref _destutils_errorMessageList);

								// An error from resolving the destination skips the row only when
								// a destination web is set. With no destination web, execution
								// goes on to the site-creation branch below.
								if (_destinationWeb != null && !string.IsNullOrEmpty(_destutils_errorMessageList))
								{
									_actionResult = -700;
									_actionRemarks = _destutils_errorMessageList;
									_actionStatus = XplicaConstantStrings.ConstStringSkipped;
									TrackImportProcess();
									TrackTaskProcessDetails();
									TrackListItemProcessCount();
									continue;
								}

								// For a list-level source, if no destination list was found and
								// the destination web is not at the decoded destination path, the
								// row is marked InError and counted in _entryListErrors.
								if (_sourceList != null && _destinationList == null && _destinationWeb != null && !string.Equals(_destinationWeb.Path, HttpUtility.UrlDecode(_destinationPath.Trim()), StringComparison.InvariantCultureIgnoreCase))
								{
									_CurrentItemDestinationPath = string.Empty;
									_actionResult = -700;
									_actionRemarks = XplicaConstantStrings.ConstStringWebExportNotdone;
									_actionStatus = XplicaConstantStrings.ConstStringInError;
									_entryListErrors++;
									TrackImportProcess();
									TrackTaskProcessDetails();
									TrackListItemProcessCount();
									continue;
								}
							}
							#endregion
							if (IsTaskCancelled && _index == 0)
							{
								_exportResult = ExportResult.TaskNotStarted;
								break;
							}

							#region EvaluateTaskProcessDetails
							// When a web is null, the template lists kept from earlier rows are
							// used instead.
							_actionName = XplicaConstantStrings.ConstStringEvaluate;
							UpdateRunnerUI(XplicaConstantStrings.ConstStringEvaluate, _index, UIUpdateState.Migration);

							if (_destinationWeb != null)
							{
								_targetWebTemplates = _destinationWeb.WebTemplateCollection_SupportedList();
								//Xplica-4921
								_targetListTemplates = _destinationWeb.ListListTemplateCollection_SupportedList();
							}
							if (_sourceWeb != null)
							{
								_sourceWebTemplates = _sourceWeb.WebTemplateCollection_SupportedList();
								//Xplica-4921
								_sourceListTemplates = _sourceWeb.ListListTemplateCollection_SupportedList();
							}
							#endregion
							#region EvaluateSourceAndDestinationDetails
							// _validateDestPathSiteCreation becomes true when a matching
							// destination subweb already exists. _createSiteOrUpdate becomes true
							// when a site was created or reused through its recycle bin and should
							// be treated as newly created.
							bool _validateDestPathSiteCreation = false;
							bool _createSiteOrUpdate = false;

							// With no source list the row migrates a whole web. The else-if below
							// handles a source path that points inside a list, and the final else
							// handles a single list.
							if (_sourceList == null)
							{
								_isSiteLevelMigration = true;

								#region Option1_WHERE_DestinationWeb_IsNull_And_SourceWeb_!IsRootWeb
								if (_destinationWeb == null && string.Equals(_sourceWeb.RelativeUrl, _sourceWeb.Path, StringComparison.InvariantCultureIgnoreCase))
								{
									try
									{
										//XPLICA-6848
										string _webTemplateFromSourceWeb = _sourceWeb.WebTemplate;
										// For SharePoint 2010 or older sources, the template is
										// read through SPMetadataRemoteUpdater when it can update
										// system metadata. Otherwise the web's own WebTemplate
										// property is used.
										if (_sourceWeb.SPVersion <= SPVersionFamily.SharePoint2010)
										{
											_x64updaterSource = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(_sourceWeb.Path, _sourceWeb.RelativeUrl, _sourceWeb.RequestManager, _sourceWeb.SPVersion);
											if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
											{
												string _modernWebTemplate = string.Empty;
												_webTemplateFromSourceWeb = _x64updaterSource.GetWebTemplate(_sourceWeb.Path, out _modernWebTemplate);
											}
										}
										_actionName = XplicaConstantStrings.ConstStringDestSiteCreate;//Xplica-5577
										UpdateRunnerUI(XplicaConstantStrings.ConstStringDestSiteCreate, _index, UIUpdateState.Migration);
										// Both branches create the subsite with the same
										// arguments, using the domain-qualified login and LCID
										// 1033 (English, United States). They differ only in which
										// string receives the status text. On success the new web
										// is loaded from the composed URL.
										if (!_destinationRequestManager.MultiInstanceSupport())
										{
											string UID1 = _destinationCredentials.Domain + XplicaConstantStrings.ConstStringSingleBackSlashPlus + _destinationCredentials.UserName;
											string _Adminuser = _destinationCredentials.UserName;
											var sourceUri = new Uri(_sourceWeb.Path);
											string param2 = string.Concat(_destinationPath.Trim().TrimEnd('/'), sourceUri.AbsolutePath);
											string _status = string.Empty;

											if (_destinationRequestManager.CreateSPOSubSite(_adminCenterURL, _sourceWeb.DisplayName, UID1, param2, string.IsNullOrEmpty(_webTemplateFromSourceWeb) ? _sourceWeb.WebTemplate : _sourceWeb.WebTemplate, 1033, ref _status))
											{
												string _error = "";
												_destinationWeb = _destinationRequestManager.GetWeb(param2, ref _error);
												_createSiteOrUpdate = true;
											}
										}
										else if (_destinationRequestManager.MultiInstanceSupport())
										{
											string _destutils_errorMessageList = string.Empty;
											string UID1 = _destinationCredentials.Domain + XplicaConstantStrings.ConstStringSingleBackSlashPlus + _destinationCredentials.UserName;
											string _Adminuser = _destinationCredentials.UserName;

											var sourceUri = new Uri(_sourceWeb.Path);
											string param2 = string.Concat(_destinationPath.Trim().TrimEnd('/'), sourceUri.AbsolutePath);
											if (_destinationRequestManager.CreateSPOSubSite(_adminCenterURL, _sourceWeb.DisplayName, UID1, param2, string.IsNullOrEmpty(_webTemplateFromSourceWeb) ? _sourceWeb.WebTemplate : _sourceWeb.WebTemplate, 1033, ref _destutils_errorMessageList))
											{
												string _error = "";
												_destinationWeb = _destinationRequestManager.GetWeb(param2, ref _error);
												_createSiteOrUpdate = true;
											}
										}
										// A loaded web is logged as SubsiteCreated with result 1.
										// If the web could not be loaded, the row is marked
										// InError and counted in _entryListErrors, and the current
										// destination path is cleared.
										if (_destinationWeb != null)
										{
											_actionResult = 1;
											//PPC-3319 - Added Log Info
											_actionSource = _sourceWeb.Path;
											_actionDestination = _destinationWeb.Path;
											_actionSourceBaseURL = _sourceWeb.Path;
											_actionDestinationBaseURL = _destinationWeb.Path;
											_actionSourceItemName = _sourceWeb.DisplayName;
											_actionDestinationItemName = _destinationWeb.DisplayName;
											_actionSorceItemID = _sourceWeb.ID.ToString();
											_actionRemarks = "";
											_actionStatus = XplicaConstantStrings.ConstStringSubsiteCreated;
											TrackImportProcess();
										}
										else
										{
											_CurrentItemDestinationPath = string.Empty;
											_actionResult = -700;
											_actionRemarks = XplicaConstantStrings.ConstStringWebExportNotdone;
											_actionStatus = XplicaConstantStrings.ConstStringInError;
											_entryListErrors++;
											TrackImportProcess();
											TrackTaskProcessDetails();
											TrackListItemProcessCount();
											continue;
										}
									}
									catch (Exception e)
									{
										// Exceptions during creation are only logged. The row
										// continues with whatever destination web is set.
										ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, new[] { Constants.ConstLogWebClientException_MethodName, e.Message });
									}
								}

								// This handles a top-level site when the task asks for one and
								// nothing was created above.
								if (_taskSettings.SiteOptions.CreateTopLevelSite && !_createSiteOrUpdate)
								{
									//Current Migration action row;
									DataRow[] aRows;
									DataRow siteRow;
									if (_isTaskReimport || _isRedo)
									{
										// Reimport and redo runs look up the earlier CreateSite
										// action for this source and index. If that action
										// targeted this source with status Replace, a reimport
										// skips the web export and a redo marks the web for
										// replacement.
										aRows = _taskSettings.GetReimportActivityRow(_actionSource, _sourceIndex.ToString(),
													ReimportActionConstants.CreateSite);
										if (aRows != null && aRows.Length != 0)
										{
											siteRow = aRows[0];
											if (siteRow[ReimportActionTableColumnConstants.DestinationPath].ToString() == _actionSource &&
												siteRow[ReimportActionTableColumnConstants.Status].ToString() == XplicaConstantStrings.ConstStringReplace)
											{
												if (_isTaskReimport)
												{
													_isElligleForWebExport = false;
												}
												if (_isRedo)
												{
													_isElligleForWebDelete = true;
												}
											}
										}
									}
									bool _siteFound = false;
									bool isRecycled = false;
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, Constants.ConstLogMessage_AboutToCreateSiteYouShouldNot);
									string _webTemplateName = string.Empty;
									if (_sourceWeb != null && _destinationWeb != null)
									{
										if (!PrepareWebExport(_sourceWeb))
										{
											_actionResult = 2;
											//PPC-3319 - Added Log info
											_actionSource = _sourceWeb.Path;
											_actionDestination = _destinationWeb.Path;
											_actionSourceBaseURL = _sourceWeb.Path;
											_actionDestinationBaseURL = _destinationWeb.Path;
											_actionSourceItemName = _sourceWeb.DisplayName;
											_actionDestinationItemName = _destinationWeb.DisplayName;
											_actionSorceItemID = _sourceWeb.ID.ToString();
											_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
											TrackImportProcess();
											continue;
										}
										Web _docResultingWeb = null;
										Web _docResultingWeb1 = null;
										//XPLICA-6374
										try
										{
											// Unless an existing site is being replaced, the
											// destination subweb named _newName, or the source
											// display name when _newName is empty, is looked up.
											// Replace mode uses the destination web itself. An
											// exception leaves the result null, and the subweb
											// then counts as absent.
											if (!_taskSettings.SiteOptions.ReplaceAvailableSite)
											{
												_docResultingWeb = _destinationWeb.GetSubWeb(_newName == string.Empty ? _sourceWeb.DisplayName : _newName);
											}
											else
											{
												_docResultingWeb = _destinationWeb;
											}
											if (_docResultingWeb != null)
											{
												_validateDestPathSiteCreation = true;

											}
										}
										catch (Exception)
										{

										}
										if (_isElligleForWebExport)
										{
											#region Options
											if (!_isIncrement)
											{
												// In redo mode, when a destination subweb exists and
												// is marked for replacement, the full web is loaded
												// (through a new RequestManager if needed) and
												// _destinationPath points at it. If that web has
												// recycle-bin items it becomes the target as a new
												// site; otherwise the row reports Unavailable and
												// counts in _entryWebErrors.
												if (_isRedo && _validateDestPathSiteCreation && _isElligleForWebDelete)
												{
													if (_docResultingWeb.Web == null)
													{
														string _webExportErrorReport = string.Empty;
														_destinationRequestManager = new RequestManager(_destinationCredentials, GetRequestParity(), _destinationAuthenticationMode, _taskSettings.DestinationSite.Provider, _parentWindow);
														_destinationRequestManager.SetADFSInformationForAuthenticationOperator(_taskRunUpdationPath);
														_docResultingWeb1 = _destinationRequestManager.GetWeb(_docResultingWeb.RelativeUrl, ref _webExportErrorReport);
														_destinationPath = _docResultingWeb1.Path;
													}
													else
													{
														_docResultingWeb1 = _docResultingWeb.Web;
														_destinationPath = _docResultingWeb1.Path;
													}

													if (_docResultingWeb.HasRecycleBinItems())
													{
														_validateDestPathSiteCreation = false;
														_createSiteOrUpdate = true;
														_destinationWeb = _docResultingWeb1;
													}
													else
													{
														_actionResult = -1;
														_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
														_actionRemarks = XplicaConstantStrings.ConstStringAvailableatDestination;
														_entryWebErrors++;
														TrackImportProcess();

														continue;
													}
												}
												else if (_taskSettings.SiteOptions.ReplaceAvailableSite && _validateDestPathSiteCreation)
												{
													// The replace-site option follows the same steps as
													// redo: load the subweb, reuse it when
													// HasRecycleBinItems is true, otherwise report it as
													// already at the destination.
													if (_docResultingWeb.Web == null)
													{
														string _webExportErrorReport = string.Empty;
														_destinationRequestManager = new RequestManager(_destinationCredentials, GetRequestParity(), _destinationAuthenticationMode, _taskSettings.DestinationSite.Provider, _parentWindow);
														_destinationRequestManager.SetADFSInformationForAuthenticationOperator(_taskRunUpdationPath);
														_docResultingWeb1 = _destinationRequestManager.GetWeb(_docResultingWeb.RelativeUrl, ref _webExportErrorReport);
														_destinationPath = _docResultingWeb1.Path;
													}
													else
													{
														_docResultingWeb1 = _docResultingWeb.Web;
														_destinationPath = _docResultingWeb1.Path;
													}

													if (_docResultingWeb.HasRecycleBinItems())
													{

														_validateDestPathSiteCreation = false;
														_createSiteOrUpdate = true;
														_destinationWeb = _docResultingWeb1;
													}
													else
													{
														_actionResult = -1;
														_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
														_actionRemarks = XplicaConstantStrings.ConstStringAvailableatDestination;
														_entryWebErrors++;
														TrackImportProcess();
														continue;
													}
												}
											}
											#endregion
											#region check_the_Template_webs
											// No reusable site exists, so a template is chosen and
											// the site is created through CreateSite.
											if (!_createSiteOrUpdate)
											{
												//PPC-3548-2
												if (_siteTemplateName == XplicaConstantStrings.ConstStringSameAsSource)
												{
													// For SameAsSource on SharePoint 2010 or older, the
													// template can only come from the updater. If the
													// updater is unusable, the row fails with a remark
													// that depends on the task direction.
													if (_sourceWeb.SPVersion <= SPVersionFamily.SharePoint2010)
													{
														_x64updaterSource = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(_sourceWeb.Path, _sourceWeb.RelativeUrl, _sourceWeb.RequestManager, _sourceWeb.SPVersion);
														if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
														{

															string _modernWebTemplate = string.Empty;
															_webTemplateName = _x64updaterSource.GetWebTemplate(_sourceWeb.Path, out _modernWebTemplate);
															_siteFound = CreateSite(_webTemplateName, isRecycled);
														}
														else
														{
															_actionResult = -1;
															_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
															_actionStatusIndex = -1;
															if (_taskSettings.TaskType == TaskTypes.FileSystemToSharePoint ||
																_taskSettings.TaskType == TaskTypes.ListManagementToSharePoint)
															{
																_actionRemarks = XplicaConstantStrings.ConstStringTemplateUnreadable;
															}
															else
															{
																_actionRemarks = XplicaConstantStrings.ConstStringErrGetSubSiteTemp;
															}
															_entryWebErrors++;
															TrackImportProcess();
															continue;
														}
													}
													else if (_sourceWeb.SPVersion > SPVersionFamily.SharePoint2010)
													{
														_webTemplateName = _sourceWeb.WebTemplate;
														_siteFound = CreateSite(_webTemplateName, isRecycled);
													}

												}
												else
												{
													// A named template is matched by display name, case
													// ignored, against the destination's templates, and
													// the first match's internal Name is used. With no
													// match, the remark depends on the task type and on
													// whether the source is a file system
													// (SPVersionFamily.File).
													IEnumerable<WebTemplate> _templates_ = from temp in _targetWebTemplates.Cast<WebTemplate>()
																						   where string.Equals(temp.TemplateDisplayName, _siteTemplateName, StringComparison.InvariantCultureIgnoreCase)
																						   select temp;
													if (_templates_.Any())
													{
														_webTemplateName = _templates_.First().Name;
														_siteFound = CreateSite(_webTemplateName, isRecycled);
													}
													else
													{
														_actionResult = -1;
														_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
														_actionStatusIndex = -1;
														if (_taskSettings.TaskType == TaskTypes.FileSystemToSharePoint && _taskSettings.TaskType != TaskTypes.ListManagementToSharePoint)
														{
															if (_sourceWeb.SPVersion == SPVersionFamily.File)
															{
																_actionRemarks = XplicaConstantStrings.ConstStringNoMatchSitetemplateForMetadata;
															}
															else
															{
																_actionRemarks = XplicaConstantStrings.ConstStringErrGetSubSiteTemplate;
															}

														}
														else
														{
															if (_sourceWeb.SPVersion == SPVersionFamily.File)
															{
																_actionRemarks = XplicaConstantStrings.ConstStringNoMatchingTopsiteTemplate;
															}
															else
															{
																_actionRemarks = XplicaConstantStrings.ConstStringErrGetTopsiteTemplate;
															}
														}
														_entryWebErrors++;
														TrackImportProcess();
														continue;
													}
												}
												// CreateSite reporting failure ends the row as
												// Unavailable, counted in _entryWebErrors.
												if (!_siteFound)
												{
													_actionResult = -1;
													_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
													_actionStatusIndex = -1;
													if (_taskSettings.TaskType == TaskTypes.FileSystemToSharePoint ||
														_taskSettings.TaskType == TaskTypes.ListManagementToSharePoint)
													{
														_actionRemarks = XplicaConstantStrings.ConstStringTemplateUnreadable;
													}
													else
													{
														_actionRemarks = XplicaConstantStrings.ConstStringErrGetTopsiteTemplate;
													}
													_entryWebErrors++;
													TrackImportProcess();
													continue;
												}
												_errorMessageListtemp = string.Empty;    //XPLICA-4609
												// After creation the destination path is resolved
												// again so a list at that path is picked up. Any
												// error skips the row.
												_destinationList = GetList(_destinationPath, _destinationRequestManager, SharePointEnvironment.DestinationSharePoint, ref _errorMessageListtemp);
												if (!string.IsNullOrEmpty(_errorMessageListtemp))
												{
													_actionResult = -700;
													_actionRemarks = _errorMessageListtemp;
													_actionStatus = XplicaConstantStrings.ConstStringSkipped;
													TrackImportProcess();
													TrackTaskProcessDetails();
													TrackListItemProcessCount();
													continue;
												}
											}
											#endregion
											else
											{
												//RESPSITE-6364
												if (_siteTemplateName == XplicaConstantStrings.ConstStringSameAsSource && _updateTemplate)
												{
													// For an existing site with SameAsSource and
													// UpdateTemplate, the destination template is
													// changed when it differs from the source template,
													// compared without case. The remark is built after
													// the update, so it reads both webs' templates at
													// that moment.
													string _webTemplateName_CompareRecycleSite = string.Empty;
													if (_sourceWeb.SPVersion <= SPVersionFamily.SharePoint2010)
													{
														_x64updaterSource = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(_sourceWeb.Path, _sourceWeb.RelativeUrl, _sourceWeb.RequestManager, _sourceWeb.SPVersion);
														if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
														{
															string _modernWebTemplate = string.Empty;
															_webTemplateName_CompareRecycleSite = _x64updaterSource.GetWebTemplate(_sourceWeb.Path, out _modernWebTemplate);
														}
													}
													else
													{
														_webTemplateName_CompareRecycleSite = _sourceWeb.WebTemplate;
													}
													if (!String.Equals(_destinationWeb.WebTemplate, _webTemplateName_CompareRecycleSite, StringComparison.InvariantCultureIgnoreCase) &&
														_destinationWeb.UpdateTemplate(_webTemplateName_CompareRecycleSite, _sourceWeb.DisplayName))
													{
														_actionResult = 1;
														//PPC-3540 - 1
														_actionRemarks = "Web template changed from " + _sourceWeb.WebTemplate + " to " + _destinationWeb.WebTemplate + " successfully";
														TrackImportProcess();
													}
												}
												//XPLICA-6374
												_destinationWeb = _docResultingWeb;
												_entryWebIgnored++;
												RequestManager FinalDestRequestForMySite = new RequestManager(_destinationCredentials, GetRequestParity(), _destinationAuthenticationMode, _taskSettings.DestinationSite.Provider, _parentWindow);

												_x64updater = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(_destinationPath, _destinationWeb.RelativeUrl, FinalDestRequestForMySite, _destinationWeb.SPVersion);
											}
										}
										else if (!_isElligleForWebExport && _validateDestPathSiteCreation && _isTaskReimport)
										{
											// On a reimport whose web export was switched off, an
											// existing subweb is reused as the destination and
											// counted as ignored.
											_entryWebIgnored++;
											_destinationWeb = _docResultingWeb;
										}
										else
										{
											// Sites created or recycled above are counted as
											// completed after their path is resolved again as a
											// list; all other cases count as ignored.
											if (_createSiteOrUpdate)
											{
												_errorMessageListtemp = string.Empty;    //XPLICA-4609
												_destinationList = GetList(_destinationPath, _destinationRequestManager, SharePointEnvironment.DestinationSharePoint, ref _errorMessageListtemp);
												if (!string.IsNullOrEmpty(_errorMessageListtemp))
												{
													_actionResult = -700;
													_actionRemarks = _errorMessageListtemp;
													_actionStatus = XplicaConstantStrings.ConstStringSkipped;
													TrackImportProcess();
													TrackTaskProcessDetails();
													TrackListItemProcessCount();
													continue;
												}
											}
											if (_createSiteOrUpdate)
											{
												_entryWebCompleted++;
											}
											else
											{
												_entryWebIgnored++;
											}
										}
									}
								}


								// When no new name was given, the destination takes the source
								// web's display name.
								if ((null == _newName || _newName == string.Empty || string.IsNullOrEmpty(_newName.Trim())) && _sourceWeb != null && _destinationWeb != null)
								{
									_newName = _sourceWeb.DisplayName;
								}
								#endregion

								if (_sourceWeb != null && _destinationWeb != null)
								{
									// If the source skeleton has a non-empty ID and the
									// destination has one, the whole area is exported through
									// ExportArea. Otherwise the web is prepared, its template is
									// optionally updated, ExportWeb runs, and quick launch
									// navigation is applied.
									WebSkeleton _sourceEnv = _sourceWeb.WebSkeleton;

									WebSkeleton _destinationEnv = _destinationWeb.WebSkeleton;
									// The site traversal options for this row's wildcard are set
									// before either export call.
									GetSiteTraversalOptions(_wildCard);

									if (_sourceEnv != null && !Guid.Equals(_sourceEnv.ID, Guid.Empty) && _destinationEnv != null)
									{
										ExportArea(_sourceEnv, _destinationEnv, _validateDestPathSiteCreation);
									}
									else
									{
										if (!PrepareWebExport(_sourceWeb))
										{
											_actionResult = 2;
											//PPC-3319 - Added Log Info
											_actionSource = _sourceWeb.Path;
											_actionDestination = _destinationWeb.Path;
											_actionSourceBaseURL = _sourceWeb.Path;
											_actionDestinationBaseURL = _destinationWeb.Path;
											_actionSourceItemName = _sourceWeb.DisplayName;
											_actionDestinationItemName = _destinationWeb.DisplayName;
											_actionSorceItemID = _sourceWeb.ID.ToString();
											_actionStatus = XplicaConstantStrings.ConstStringUnavailable;
											TrackImportProcess();
											continue;
										}
										try
										{
											if (_siteTemplateName == XplicaConstantStrings.ConstStringSameAsSource && _updateTemplate)
											{
												string _webTemplateName_CompareTemplateForexport = string.Empty;
												if (_sourceWeb.SPVersion <= SPVersionFamily.SharePoint2010)
												{
													_x64updaterSource = new Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater(_sourceWeb.Path, _sourceWeb.RelativeUrl, _sourceWeb.RequestManager, _sourceWeb.SPVersion);
													if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
													{

														string _modernWebTemplate = string.Empty;
														_webTemplateName_CompareTemplateForexport = _x64updaterSource.GetWebTemplate(_sourceWeb.Path, out _modernWebTemplate);
													}
												}
												else
												{
													_webTemplateName_CompareTemplateForexport = _sourceWeb.WebTemplate;
												}
												if (!string.Equals(_destinationWeb.WebTemplate, _webTemplateName_CompareTemplateForexport, StringComparison.InvariantCultureIgnoreCase) && _destinationWeb.UpdateTemplate(_webTemplateName_CompareTemplateForexport, _sourceWeb.DisplayName))
												{
													_actionResult = 1;
													//PPC-3540 - 1
													_actionRemarks = "Web template changed from " + _sourceWeb.WebTemplate + " to " + _destinationWeb.WebTemplate + " successfully";
													TrackImportProcess();
												}
											}
										}
										catch (Exception e)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, new[] { Constants.ConstLogWebClientException_MethodName, e.Message });
										} //PPC-3543

										ExportWeb(_sourceWeb, _destinationWeb, _validateDestPathSiteCreation);

										if (_sourceWeb != null && _destinationWeb != null)
										{
											// Quick launch is copied only when the source version
											// is above zero and the destination is newer than
											// SharePoint 2007.
											if (_sourceWeb.SPVersion > 0 && _destinationWeb.SPVersion > SPVersionFamily.SharePoint2007)
											{
												SetQuickLaunchNavigation(_destinationWeb.RequestManager, _sourceWeb, _destinationWeb);
											}
										}
									}

								}
							}
							else if (_sourceList != null && !string.Equals(_sourceList.Path.Trim().TrimEnd('/'), _sourcePath.Trim().TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase))
							{
								// The source path points below the list's own path (trailing
								// slashes and case ignored). GetFolderByRelativeURL resolves the
								// object and reports its type through the ref argument, and that
								// type drives Export.
								RemoteObjectType relativeTargetObjectType = RemoteObjectType.Web; //Use temp object only
								object _sourceObject = _sourceList.Web.GetFolderByRelativeURL(_sourcePath, ref relativeTargetObjectType);
								PrepareExport(false, _destinationList.Web, true);
								Export(_sourceObject, relativeTargetObjectType, false);
							}
							else
							{
								//XPLICA-6200
								if ((null == _destinationList) && _destinationWeb != null && _sourceList != null)
								{
									// When no destination list was found but a destination web
									// exists, a list named _newName (or the source list's name) is
									// looked up there. If it is found, the destination path is
									// updated to it.
									_destinationList = _destinationWeb.GetSubList(_newName == string.Empty ? _sourceList.DisplayName : _newName);
									if (_destinationList != null)
									{
										_destinationPath = _destinationList.Path;
									}
								}

								if (_sourceList != null && _destinationWeb != null)
								{
									_sourceWeb = _sourceList.Web;
									// When list workflows are migrated and the source web names a
									// list-template list, that list is processed first.
									// _sourceList and _sourcePath are saved and restored around
									// the call, so the main ProcessList below works on this row's
									// list.
									if (_taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && !string.IsNullOrEmpty(_sourceWeb.ListTemplateName_SPName) && _taskSettings.SharePointContentOptions.WorkflowType == SPContentOptions.WorkflowTypes.List && CanProceed)
									{
										List _listTemplateList = _sourceWeb.GetSubList(_sourceWeb.ListTemplateName_SPName);
										if (_listTemplateList != null)
										{
											List _sourceListTemp = _sourceList;
											string _sourcePathTemp = _sourcePath;
											ProcessList(_listTemplateList, _destinationWeb, _sourceWeb, false, false, false);
											_sourceList = _sourceListTemp;
											_sourceListTemp = null;
											_sourcePath = _sourcePathTemp;
											_sourcePathTemp = string.Empty;
										}
									}
									ProcessList(_sourceList, _destinationWeb, _sourceWeb, false, false, false);
								}

								// Quick launch nodes are gathered per destination path. A
								// SharePoint 2007 source is read through the updater and rebuilt
								// two levels deep, with child nodes given no children of their
								// own. Newer sources supply nodes directly. Dictionary.Add throws
								// on a repeated key, but the dictionary is recreated for every
								// row.
								if (_sourceWeb != null && _destinationWeb != null && _sourceWeb.SPVersion > 0 && _destinationWeb.SPVersion > SPVersionFamily.SharePoint2007)
								{
									if (_sourceWeb.SPVersion == SPVersionFamily.SharePoint2007 && _x64updaterSource != null)
									{
										try
										{
											List<NavigationNode> _navigationNodes = new List<NavigationNode>();
											foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.NavigationNodes n in _x64updaterSource.GetQuickLinks(_sourceWeb.RelativeUrl, _sourceWeb.Path))
											{
												List<NavigationNode> childNodes = new List<NavigationNode>();
												if (n.ChildNodes != null)
												{
													foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.NavigationNodes cn in n.ChildNodes)
													{
														childNodes.Add(new NavigationNode(cn.Title, cn.Url, null, cn.Order));
													}
												}
												NavigationNode parentNodes = new NavigationNode(n.Title, n.Url, childNodes, n.Order);
												_navigationNodes.Add(parentNodes);
											}
											if (_navigationNodes.Count > 0)
											{
												_quickLaunchNodes.Add(_destinationWeb.Path, _navigationNodes);
											}
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, new[] { Constants.ConstLogMessage_WebException_SetQuickLaunch, ex.Message });
										}
									}
									else if (_sourceWeb.SPVersion > SPVersionFamily.SharePoint2007)
									{
										_quickLaunchNodes.Add(_destinationWeb.Path, _sourceWeb.QuickLauchNodes());
									}
								}
								// Top link nodes are gathered only when the source web's UseTopNav
								// is false, reading 2007 sources through the updater in the same
								// two-level form as quick launch.
								if (_sourceWeb != null && _sourceWeb.SPVersion > 0)
								{
									if (!_sourceWeb.UseTopNav)
									{
										if (_sourceWeb.SPVersion == SPVersionFamily.SharePoint2007 && _x64updaterSource != null)
										{
											try
											{
												List<NavigationNode> _topNavigationNodes = new List<NavigationNode>();
												foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.NavigationNodes n in _x64updaterSource.GetTopLinks(_sourceWeb.RelativeUrl, _sourceWeb.Path))
												{
													List<NavigationNode> childNodes = new List<NavigationNode>();
													if (n.ChildNodes != null)
													{
														foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.NavigationNodes cn in n.ChildNodes)
														{
															childNodes.Add(new NavigationNode(cn.Title, cn.Url, null, cn.Order));
														}

													}
													NavigationNode parentNodes = new NavigationNode(n.Title, n.Url, childNodes, n.Order);
													_topNavigationNodes.Add(parentNodes);
												}
												if (_topNavigationNodes.Count > 0)
												{
													_topLinkNodes.Add(_destinationWeb.Path, _topNavigationNodes);
												}
											}
											catch (Exception ex)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, new[] { Constants.ConstLogMessage_WebException_SetTopLinks, ex.Message });
											}
										}
										else if (_sourceWeb.SPVersion > SPVersionFamily.SharePoint2007)
										{
											_topLinkNodes.Add(_destinationWeb.Path, _sourceWeb.GetTopLinkNodes());
										}
									}
								}
								// The navigation is applied to the destination. The home page and
								// global navigation are copied only when the home page option is
								// AssignFromSource.
								if (_sourceWeb != null && _destinationWeb != null && _sourceWeb.SPVersion > 0 && _destinationWeb.SPVersion > SPVersionFamily.SharePoint2007)
								{
									SetQuickLaunchNavigation(_destinationWeb.RequestManager, _sourceWeb, _destinationWeb);
								}
								if (_sourceWeb != null && _destinationWeb != null && _sourceWeb.SPVersion > 0 && _destinationWeb.SPVersion > SPVersionFamily.SharePoint2007 && _taskSettings.WebPageOption.HomePageOption == WebPageOptions.HomePageOptions.AssignFromSource)
								{
									SetHomePageAndGlobalNavigation(_sourceWeb, _destinationWeb);
								}
							}
							#endregion
							// The export result is mapped to the row status. Complete or
							// RootObjectReached give Completed, or CompletedWithErrors when
							// _totalErrors is above zero. Any result not listed leaves the status
							// as it was.
							if (_exportResult == ExportResult.Complete || (_exportResult == ExportResult.RootObjectReached))
							{

								if (_totalErrors > 0)
								{
									_actionStatus = XplicaConstantStrings.ConstStringCompletedWithErrors;
								}
								else
								{
									_actionStatus = XplicaConstantStrings.ConstStringCompleted;
								}
							}
							else if (_exportResult == ExportResult.CouldntContinue)
							{
								_actionStatus = XplicaConstantStrings.ConstStringCompletedWithErrors;
							}
							else if (_exportResult == ExportResult.InCompleteByEvalLimit)
							{
								_actionStatus = XplicaConstantStrings.ConstStringInCompletedByEvaluationLimit;
							}
							else if (_exportResult == ExportResult.InCompleteByCancellation)
							{
								_actionStatus = XplicaConstantStrings.ConstStringInCompletedByCancellation;
							}

							// The row is finished: it now counts toward overall progress at 100%,
							// and the source index and processed counters advance before the final
							// tracking calls.
							_canIncludeInOverallProgress = true;

							_percentageCompleted = 100;
							_importSourceIndex++;
							_overallItemsProcessed++;
							UpdateRunnerUI(XplicaConstantStrings.ConstStringComplete, _index, UIUpdateState.Migration);
							TrackTaskProcessDetails();
							TrackListItemProcessCount();
							#region RelatedIssue
							try
							{
								// Related-issue links are restored after the row. Each handler
								// gathers the other handlers that share its SourceRelatedID but
								// have a different SourceIssueID, and joins their titles with the
								// splitter. Example: A(related 5, issue 1, title "x") and
								// B(related 5, issue 2, title "y") give A the titles "y" plus the
								// splitter.
								if (_nonCurrentItemHandler.Count() > 0)
								{
									_actionName = XplicaConstantStrings.ConstStringProcessInTransition;
									UpdateRunnerUI(XplicaConstantStrings.ConstStringProcessInTransition, _index, UIUpdateState.Migration);
								}

								//PPC-4608
								foreach (RelatedIssueHandler handler in _issueListHandler)
								{
									IEnumerable<RelatedIssueHandler> uniqueHandler;
									uniqueHandler = from hdlr in _issueListHandler.Cast<RelatedIssueHandler>() where string.Equals(hdlr.SourceRelatedID, handler.SourceRelatedID, StringComparison.InvariantCultureIgnoreCase) select hdlr;

									bool isMultiselect = false;
									string titles = string.Empty;
									string title = string.Empty;
									string value = string.Empty;
									foreach (RelatedIssueHandler sourceHandler in uniqueHandler)
									{
										if (!string.Equals(sourceHandler.SourceIssueID.Trim(), handler.SourceIssueID.Trim(), StringComparison.InvariantCultureIgnoreCase))
										{
											titles += sourceHandler.TitleValue + Constants.RelatedIssueSplitter;
											isMultiselect = true;
										}
									}
									if (isMultiselect)
									{
										// The joined titles are turned into a lookup title and
										// value. The target item's author is mapped again to a
										// destination user, and the ID lookup field is written
										// before Update.
										_destinationList.Schema.FieldSchemaCollection.Field(XplicaConstantStrings.StrIDField).ManageLookUpValue(titles, ref title, ref value);
										ListItem sourceitem = _destinationList.GetItemAtIndex(_destinationList.Schema.FieldSchemaCollection.Field(XplicaConstantStrings.ItemID), handler.TargetItemID);
										string _errReport1 = string.Empty;
										string result1ID1 = _destinationWeb.ManageUser(sourceitem.CreatedBy, UserIDQueryType.UserLoginName, ref _errReport1);
										sourceitem.MapItemField(ItemField.CreatedBy, result1ID1);
										sourceitem.MapItemField(XplicaConstantStrings.StrIDField, value);
										sourceitem.Update();
									}
								}
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, Constants.ConstLogMessage_RelatedIssueOperationComplete);
								_nonCurrentItemHandler.Clear();
							}
							catch (Exception)
							{
								// The first failure stops the remaining handlers, and
								// _nonCurrentItemHandler is then not cleared.
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, Constants.ConstLogMessage_GeneralExceptionIndex);
							}
							#endregion

							// Stopping for the evaluation limit or for cancellation ends the loop,
							// but the close-out section still runs.
							if (_exportResult == ExportResult.InCompleteByEvalLimit || _exportResult == ExportResult.InCompleteByCancellation)
							{
								break;
							}
							//For WebExport web option
							isWebLevelMigration = false;
						}
					}
				}
			}

			// The close-out below runs whether the loop finished, broke early or never started.
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, Constants.ConstLogMessage_ForiLoopCompleted);
			#region CloseExportProcess
			{
				#region Process DelayedLookups

				try
				{
					if (_selfLookupHandler.Count() > 0)
					{
						_actionName = XplicaConstantStrings.ConstStringProcessInTransition;
						UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
					}
					// Ordering by !IsItemExists puts handlers whose item exists first, because
					// false sorts before true.
					IEnumerable<SelfLookupHandler> nonDuplicateresultQuery = from g in _selfLookupHandler.Cast<SelfLookupHandler>()
																			 orderby !g.IsItemExists
																			 select g;
					// This uses the source and destination lists left by the last processed row.
					// If either is null, nothing is exported and only a log entry is written.
					if (_sourceList != null && _destinationList != null)
					{
						foreach (SelfLookupHandler handler in nonDuplicateresultQuery)
						{
							RemoteObjectType sourceRelObjType = RemoteObjectType.Web;
							RemoteObjectType targetRelObjType = RemoteObjectType.Web;

							SelfLookupHandler _handler = handler;

							// A handler is skipped when any handler with the same Title has no
							// existing item, or when it is itself marked as a duplicate.
							IEnumerable<SelfLookupHandler> _boolresult = from boolhdlr in _selfLookupHandler.Cast<SelfLookupHandler>()
																		 where ((boolhdlr.Title == _handler.Title) && (!boolhdlr.IsItemExists))
																		 select boolhdlr;
							//XPLICA-4089
							if (_boolresult.Count() == 0 && !_handler.IsDuplicate)
							{
								object sourceObject = _sourceList.GetFolderByRelativeURL(handler.SourcePath, ref sourceRelObjType);
								object targetObject = _destinationList.GetFolderByRelativeURL(handler.TargetPath, ref targetRelObjType);
								Folder _destinationParent = null;
								// The destination parent is the list's root folder when the target
								// path resolves to the list, or the folder itself when it resolves
								// to a folder. Any other type leaves it null.
								if (targetRelObjType == RemoteObjectType.List)
								{
									_destinationParent = _destinationList.RootFolder;
								}
								else if (targetRelObjType == RemoteObjectType.Folder)
								{
									_destinationParent = targetObject as Folder;
								}
								if (sourceRelObjType == RemoteObjectType.ListItem)
								{
									// The item is exported again with specific versions, from the
									// handler's recorded version up to the item's current check-in
									// major version. Example: recorded "2" and checked in at 5.0
									// give versions 2 to 5.
									_taskSettings.FileOptions.VersionStartRange = handler.SourceVersion;
									_taskSettings.FileOptions.VersionEndRange = ((ListItem)sourceObject).CheckInVersion().Major.ToString();
									_taskSettings.FileOptions.VersionType = FileOptions.ExportVersionType.SpecificVersions;
									ExportListItem((ListItem)sourceObject, _destinationParent, 0, false);
									ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, new[] { ((ListItem)sourceObject).Path, ((ListItem)sourceObject).DisplayName });
								}
							}
						}
					}
					else
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_Index, Constants.ConstLogVariable_Index, Constants.ConstLogMessage_IsSourceListOrDestListIsNull); //XPLICA-5321
					}
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_General, Constants.ConstLogVariable_Index, Constants.ConstLogSelfLookupExceptionMessage + ex.Message);
				}
				#endregion

				#region Process WebPart
				try
				{
					// Web parts collected during the run are exported only if there are any. A
					// failure is logged and does not prevent EndExportProcess from running.
					if (_webPartDetails.Count > 0)
					{
						ExportWebPartForList();
					}
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ConstLogSection_General, Constants.ConstLogVariable_Index, Constants.ConstLogWebPartExceptionMessage + ex.Message);
				}
				#endregion
			}
			// EndExportProcess runs first, then each Open XML manager and text reader that is
			// still set is closed.
			EndExportProcess();
			if (_openXmlManager != null)
				_openXmlManager.Close();
			if (_textReader != null)
				_textReader.CloseReader();
			if (m_openXmlManager != null)
				m_openXmlManager.Close();
			if (m_textReader != null)
				m_textReader.CloseReader();
			#endregion
		}
	}
}
