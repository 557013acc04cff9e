/*
 * Runs one export task that copies content from a source SharePoint list, folder, file or item
 * into a destination list. RunTask loads the task settings and saved credentials, then calls
 * InitializeTask. It archives the settings and any named templates into the task folder, then runs
 * either the migration or the interactive copy, and maps the resulting ExportResult to a
 * RunTaskResult. CopyTask finds or creates the destination folder, works out what kind of object
 * the source URL points at, and hands it to ProcessFolder, ProcessFile or ProcessListItem.
 * ReleaseResources tears down lists, sessions and reports and adjusts the final result. The
 * remaining helpers load metadata or retry tables, connect to lists and build the column mapper.
 * They share state through instance fields such as taskSettings, exportResult, errorCount and
 * errorDetails.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Reflection;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ServerExtensions;

namespace Pelvera.XPlica.Exporting
{
	public partial class TaskProcessManager : ExportTaskBase, ITaskRunner
	{
		/// <summary>
		/// Does work only when taskType is CollectionToCollection or ListToList; any other or null
		/// type just logs and returns true. It returns false only when the destination folder
		/// cannot be found or created. An unrecognised source object reports error -3 but still
		/// returns true, so callers must read exportResult, not the return value, to learn the
		/// outcome.
		/// </summary>
		internal bool CopyTask()
		{
			// Destination folder handle; it is disposed and nulled on every early return and at
			// the end of the main branch.
			SPFolder spfolder = null;
			Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CopyTask", "Start");
			TaskRunnerEventSource.ReportActivity(false);
			string text = this.taskType;
			if (text != null)
			{
				if (text == LookupResolver.CollectionMode.CollectionToCollection || text == LookupResolver.CollectionMode.ListToList)
				{
					this.taskStatus = "Started";
					this.RaiseStatusChanged();
					// The relative URL is recorded before the existence check and recorded again
					// after the optional subfolder step, so it always names the folder actually
					// used.
					spfolder = this.destinationList.GetFolder(this.destinationFolderUrl);
					this.destinationFolderRelativeUrl = spfolder.RelativeUrl;
					if (!spfolder.Exists)
					{
						// A missing destination folder is an error with code -2 unless the
						// settings allow creating unavailable folders.
						if (!this.taskSettings.FolderOptions.CreateUnavailableFolders)
						{
							this.errorCode = -2;
							this.errorDetails = "Source folder not exist.";
							this.errorTitle = "Source side settings";
							this.ReportError();
							spfolder.Dispose();
							spfolder = null;
							return false;
						}
						// CreateFolder takes the folder by ref, so on success spfolder may refer
						// to the newly created folder.
						if (!this.CreateFolder(ref spfolder))
						{
							this.errorCode = -2;
							this.errorDetails = "Couldn't create a unavailable folder.";
							this.errorTitle = "Source side settings";
							this.ReportError();
							spfolder.Dispose();
							spfolder = null;
							return false;
						}
					}
					// The extra subfolder applies only to ListToList tasks. One leading and one
					// trailing slash are stripped before joining. For example, folder URL
					// "Shared/Docs" with subFolderPath "/2020/Q1/" becomes "Shared/Docs/2020/Q1".
					if (this.taskType == LookupResolver.CollectionMode.ListToList && !string.IsNullOrEmpty(this.subFolderPath))
					{
						string searchPath = this.subFolderPath;
						// The folder URL is read before the handle is disposed, because it is
						// needed to build the subfolder path.
						string folderUrl = spfolder.FolderUrl;
						if (spfolder != null)
						{
							spfolder.Dispose();
							spfolder = null;
						}
						if (searchPath.StartsWith("/"))
						{
							searchPath = searchPath.Substring(1);
						}
						if (searchPath.EndsWith("/"))
						{
							searchPath = searchPath.Substring(0, searchPath.Length - 1);
						}
						folderUrl = folderUrl + "/" + searchPath;
						spfolder = this.destinationList.GetFolder(folderUrl);
						Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CopyTask", folderUrl);
						// Unlike the base folder, the subfolder is created whenever it is missing,
						// whatever CreateUnavailableFolders says.
						if (!spfolder.Exists && !this.CreateFolder(ref spfolder))
						{
							this.errorCode = -2;
							this.errorDetails = "Couldn't create a folder.";
							this.errorTitle = "Source side settings";
							this.ReportError();
							spfolder.Dispose();
							spfolder = null;
							return false;
						}
					}
					this.destinationFolderRelativeUrl = spfolder.RelativeUrl;
					this.taskStatus = "Searching";
					this.RaiseStatusChanged();
					RemoteObjectType remoteObjectType = RemoteObjectType.Unknown;
					// GetRemoteObject sets remoteObjectType through the ref argument, and that
					// type chooses which branch processes the source below.
					object remoteObject = this.sourceList.ParentWeb.GetRemoteObject(this.sourceObjectUrl, ref remoteObjectType);
					TaskRunnerEventSource.ReportActivity(false);
					Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CopyTask", remoteObjectType.ToString());
					// A list source is processed through its root folder, and flag tells
					// ProcessFolder that the folder is a list root rather than a plain folder.
					if (remoteObjectType == RemoteObjectType.Folder || remoteObjectType == RemoteObjectType.List)
					{
						this.progressWeight = 1.0;
						this.perc = 0.0;
						SPFolder spfolder2 = null;
						bool flag = false;
						if (typeof(SPFolder).Equals(remoteObject.GetType()))
						{
							spfolder2 = (remoteObject as SPFolder);
						}
						else if (typeof(SPList).Equals(remoteObject.GetType()))
						{
							spfolder2 = (remoteObject as SPList).RootFolder;
							flag = true;
						}
						Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CopyTask", spfolder2.AbsoluteUrl);
						// The second argument is the source URL relative to its web: the web URL
						// plus the separating slash is cut off. If the web URL is W and the source
						// is W + "/Docs/F", the argument is "Docs/F". With skipRootFolder set, the
						// root folder is never recreated; otherwise CreateRootFolder decides.
						if (this.skipRootFolder)
						{
							this.ProcessFolder(spfolder2, this.sourceObjectUrl.Substring(this.sourceList.ParentWeb.Url.Length + 1), spfolder, false, flag, 1.0);
						}
						else
						{
							this.ProcessFolder(spfolder2, this.sourceObjectUrl.Substring(this.sourceList.ParentWeb.Url.Length + 1), spfolder, this.taskSettings.FolderOptions.CreateRootFolder, flag, 1.0);
						}
						// Outcome priority: a stop via canContinue wins over cancellation, which
						// wins over the evaluation limit; only if none applies is the run
						// Complete. The same ladder is repeated for files and items.
						if (!this.canContinue)
						{
							this.exportResult = TaskProcessManager.ExportResult.CouldntContinue;
						}
						else if (this.IsCancelled)
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByCancellation;
						}
						else if (!LicenseManager.IsWithinEvaluationLimit())
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByEvalLimit;
						}
						else
						{
							this.exportResult = TaskProcessManager.ExportResult.Complete;
						}
					}
					else if (remoteObjectType == RemoteObjectType.File)
					{
						this.progressWeight = 1.0;
						this.perc = 0.0;
						SPFile spfile = remoteObject as SPFile;
						// With exactly one item metadata rule, MigrateIfRuleSatisfied is forced on
						// before a single file or item is processed.
						if (this.taskSettings.ItemMetadataRules.Count == 1)
						{
							this.taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
						}
						this.oldFieldValues = new Dictionary<string, string>();
						// Default column values of the destination folder are loaded into
						// oldFieldValues before the file is processed. The item branch below does
						// not load them.
						this.oldFieldValues = this.destinationList.GetDefaultValues(spfolder.RelativeUrl, spfolder);
						// bProcessFile only gates the copy; the file handle is disposed either
						// way.
						if (this.bProcessFile)
						{
							this.ProcessFile(spfile, spfolder, 1.0);
						}
						spfile.Dispose();
						spfile = null;
						remoteObject = null;
						if (!this.canContinue)
						{
							this.exportResult = TaskProcessManager.ExportResult.CouldntContinue;
						}
						else if (this.IsCancelled)
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByCancellation;
						}
						else if (!LicenseManager.IsWithinEvaluationLimit())
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByEvalLimit;
						}
						else
						{
							this.exportResult = TaskProcessManager.ExportResult.Complete;
						}
					}
					else if (remoteObjectType == RemoteObjectType.Item)
					{
						this.progressWeight = 1.0;
						this.perc = 0.0;
						SPListItem splistItem = remoteObject as SPListItem;
						if (this.taskSettings.ItemMetadataRules.Count == 1)
						{
							this.taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
						}
						if (this.bProcessFile)
						{
							this.ProcessListItem(splistItem, spfolder, 1.0);
						}
						splistItem.Dispose();
						splistItem = null;
						remoteObject = null;
						if (!this.canContinue)
						{
							this.exportResult = TaskProcessManager.ExportResult.CouldntContinue;
						}
						else if (this.IsCancelled)
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByCancellation;
						}
						else if (!LicenseManager.IsWithinEvaluationLimit())
						{
							this.exportResult = TaskProcessManager.ExportResult.InCompleteByEvalLimit;
						}
						else
						{
							this.exportResult = TaskProcessManager.ExportResult.Complete;
						}
					}
					else
					{
						// Any other object type, including Unknown, reports error -3 and leaves
						// exportResult unchanged.
						this.errorCode = -3;
						this.errorTitle = "The given URL is invalid. Folder does not exist";
						this.ReportError();
					}
					spfolder.Dispose();
					spfolder = null;
				}
			}
			Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CopyTask", "End");
			return true;
		}

		/// <summary>
		/// Teardown order matters. Lists are closed and reports saved while both lists still exist.
		/// Cookies are read back from the column mapper before the destination list is disposed.
		/// Sessions, the report writer, site mappings and the item connections follow. Finally the
		/// result is adjusted: Complete with errorCount 3 becomes Incomplete, and Undefined with
		/// zero errors and zero warnings becomes Complete. Any other combination is left as it is.
		/// </summary>
		internal override void ReleaseResources()
		{
			this.isDisposed = true;
			// Analysis-only runs also empty the field name and metadata rule collections in the
			// settings.
			if (this.isAnalysisOnly)
			{
				this.taskSettings.FieldNameCollection.Clear();
				this.taskSettings.ItemMetadataRules.Clear();
				this.taskSettings.FolderMetadataRules.Clear();
			}
			if (this.sourceList != null && this.destinationList != null)
			{
				this.CloseLists(this.sourceList, this.destinationList);
				this.SaveReports();
			}
			if (this.sourceList != null)
			{
				this.sourceList.Dispose();
				this.sourceList = null;
			}
			if (this.destinationList != null)
			{
				this.UpdateCookieContainer(this.columnMapper, this.destinationCredential, false);
				this.destinationList.Dispose();
				this.destinationList = null;
			}
			if (this.sourceSession != null)
			{
				this.sourceSession.Dispose();
				this.sourceSession = null;
			}
			if (this.destinationSession != null)
			{
				this.destinationSession.Dispose();
				this.destinationSession = null;
			}
			if (this.reportWriter != null)
			{
				this.CloseReportWriter(this.reportFilePath, this.reportSummaryPath);
			}
			if (this.siteMappingTable != null)
			{
				this.SaveSiteMappings();
			}
			// Failures while closing connections are only logged, so the result adjustment below
			// still runs.
			try
			{
				this.taskSettings.ExportItems.CloseConnection();
				// The lookup connection is opened from the batch file only for ListToList tasks
				// that use it as a lookup file, so it is closed only in that case.
				if (this.taskType == LookupResolver.CollectionMode.ListToList && this.taskSettings.IsBatchFileUsedAsLookupFile)
				{
					this.taskSettings.Lookup.CloseConnection();
				}
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog("ExportTask", "Dispose", ex.Message);
			}
			if (this.exportResult == TaskProcessManager.ExportResult.Complete && this.errorCount > 0)
			{
				this.exportResult = TaskProcessManager.ExportResult.Incomplete;
				return;
			}
			if (this.errorCount <= 0 && this.warningCount <= 0 && this.exportResult == TaskProcessManager.ExportResult.Undefined)
			{
				this.exportResult = TaskProcessManager.ExportResult.Complete;
			}
		}

		/// <summary>
		/// Closes the export items connection and disposes the items table; an exception is logged
		/// and not rethrown, so the table may stay undisposed if the close fails.
		/// </summary>
		private void CloseItemsConnection()
		{
			try
			{
				this.taskSettings.ExportItems.CloseConnection();
				this.itemsTable.Dispose();
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "Dispose", ex.InnerException);
			}
		}

		/// <summary>
		/// Writes siteMappings as XML to "sitemappings.xml" in the task folder, encoded as UTF-16
		/// (Encoding.Unicode). taskPath is joined by plain concatenation, so it is expected to end
		/// with a separator. The writer is flushed and closed in the finally block even when
		/// writing fails.
		/// </summary>
		private void SaveSiteMappings()
		{
			XmlTextWriter xmlTextWriter = null;
			try
			{
				xmlTextWriter = new XmlTextWriter(this.taskPath + "sitemappings.xml", Encoding.Unicode);
				this.siteMappings.WriteXml(xmlTextWriter);
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "SaveSiteMappings", ex.Message);
			}
			finally
			{
				if (xmlTextWriter != null)
				{
					xmlTextWriter.Flush();
					xmlTextWriter.Close();
					xmlTextWriter = null;
				}
			}
		}

		/// <summary>
		/// The result starts as SourceOrDestinationConnectionFailed, so any exception caught below
		/// returns that value. Settings must be loaded, and on scheduled runs the saved credentials
		/// fetched, before InitializeTask. Task types containing "InteractiveCopy" skip template
		/// archiving and run RunInteractiveCopy; all others run RunMigration. ExportResult values
		/// not mapped below, such as Incomplete, keep the default result.
		/// </summary>
		public RunTaskResult RunTask(bool isScheduledRun)
		{
			RunTaskResult result = RunTaskResult.SourceOrDestinationConnectionFailed;
			try
			{
				TaskRunnerEventSource.ReportTaskStatus("Started", "", "", 0, 0, 0uL, 0uL, 0uL, 0uL, 0uL);
				// The task folder must exist before the settings and templates are copied into it.
				if (!Directory.Exists(this.taskPath))
				{
					Directory.CreateDirectory(this.taskPath);
				}
				this.taskSettings = TaskSettings.Load(this.taskName, this.taskType);
				if (isScheduledRun)
				{
					if (this.taskSettings.SourceSite.SaveCredential)
					{
						this.sourceCredential = WaitingTasks.getCredentialFromDBTask(this.taskSettings.SourceSite.UserContextName);
					}
					if (this.taskSettings.DestinationSite.SaveCredential)
					{
						this.destinationCredential = WaitingTasks.getCredentialFromDBTask(this.taskSettings.DestinationSite.UserContextName);
					}
				}
				this.InitializeTask();
				// File.Copy without the overwrite flag throws if the target already exists; the
				// outer catch logs it and the default result is returned.
				File.Copy(this.taskSettings.NamesOfAllSettingsFiles(), this.taskPath + "xplicataskdata.xml");
				if (File.Exists(this.taskSettings.AllRulesFileName()))
				{
					File.Copy(this.taskSettings.AllRulesFileName(), this.taskPath + "allrules.xml");
				}
				// Each named template is looked up as "<name>.etut" in its configured folder and
				// copied into a subfolder of the task folder. It is silently skipped if the folder
				// or the file is absent, although the target subfolder is still created once the
				// source folder exists.
				if (!this.taskType.Contains("InteractiveCopy"))
				{
					if (File.Exists(this.taskSettings.NamesOfAllowedEntitiesFile()))
					{
						File.Copy(this.taskSettings.NamesOfAllowedEntitiesFile(), this.taskPath + "segopo_values.xml");
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.UserTemplateName))
					{
						string text = ConfigurationManager.Default.NUserTemplate();
						if (Directory.Exists(text))
						{
							string text2 = Path.Combine(this.taskPath, "UserTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "UserTemplate"));
							string text3 = Path.Combine(text, this.taskSettings.Lookup.UserTemplateName + ".etut");
							if (File.Exists(text3))
							{
								File.Copy(text3, text2 + "\\" + this.taskSettings.Lookup.UserTemplateName + ".etut");
							}
						}
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.DomainTemplateName))
					{
						string text4 = ConfigurationManager.Default.NDomainTemplate();
						if (Directory.Exists(text4))
						{
							string text5 = Path.Combine(this.taskPath, "DomainTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "DomainTemplate"));
							string text6 = Path.Combine(text4, this.taskSettings.Lookup.DomainTemplateName + ".etut");
							if (File.Exists(text6))
							{
								File.Copy(text6, text5 + "\\" + this.taskSettings.Lookup.DomainTemplateName + ".etut");
							}
						}
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.PermissionMappingTemplate))
					{
						string text7 = ConfigurationManager.Default.NPermMapTemplate();
						if (Directory.Exists(text7))
						{
							string text8 = Path.Combine(this.taskPath, "PermissionMappingTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "PermissionMappingTemplate"));
							string text9 = Path.Combine(text7, this.taskSettings.Lookup.PermissionMappingTemplate + ".etut");
							if (File.Exists(text9))
							{
								File.Copy(text9, text8 + "\\" + this.taskSettings.Lookup.PermissionMappingTemplate + ".etut");
							}
						}
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.ColumnMappingTemplate))
					{
						string text10 = ConfigurationManager.Default.NColMapTemplate();
						if (Directory.Exists(text10))
						{
							string text11 = Path.Combine(this.taskPath, "ColumnMappingTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "ColumnMappingTemplate"));
							string text12 = Path.Combine(text10, this.taskSettings.Lookup.ColumnMappingTemplate + ".etut");
							if (File.Exists(text12))
							{
								File.Copy(text12, text11 + "\\" + this.taskSettings.Lookup.ColumnMappingTemplate + ".etut");
							}
						}
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.ColumnCreationOptionTemplateName))
					{
						string text13 = ConfigurationManager.Default.NColCreTemplate();
						if (Directory.Exists(text13))
						{
							string text14 = Path.Combine(this.taskPath, "ColumnCreationOptionTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "ColumnCreationOptionTemplate"));
							string text15 = Path.Combine(text13, this.taskSettings.Lookup.ColumnCreationOptionTemplateName + ".etut");
							if (File.Exists(text15))
							{
								File.Copy(text15, text14 + "\\" + this.taskSettings.Lookup.ColumnCreationOptionTemplateName + ".etut");
							}
						}
					}
					if (!string.IsNullOrEmpty(this.taskSettings.Lookup.ListCreationOptionTemplateName))
					{
						string text16 = ConfigurationManager.Default.NListCreTemplate();
						if (Directory.Exists(text16))
						{
							string text17 = Path.Combine(this.taskPath, "ListCreationOptionTemplate");
							Directory.CreateDirectory(Path.Combine(this.taskPath, "ListCreationOptionTemplate"));
							string text18 = Path.Combine(text16, this.taskSettings.Lookup.ListCreationOptionTemplateName + ".etut");
							if (File.Exists(text18))
							{
								File.Copy(text18, text17 + "\\" + this.taskSettings.Lookup.ListCreationOptionTemplateName + ".etut");
							}
						}
					}
					// The field value map is copied under the fixed name NameAndValueMappings.map.
					// The FieldValueMapping folder is created even when no source map exists.
					string text19 = ConfigurationManager.Default.NFieldValueMap();
					string text20 = Path.Combine(text19, "G#dv+eu*gQu31OOa.map");
					Directory.CreateDirectory(Path.Combine(this.taskPath, "FieldValueMapping"));
					if (File.Exists(text20))
					{
						File.Copy(text20, this.taskPath + "FieldValueMapping/NameAndValueMappings.map");
					}
					this.RunMigration();
				}
				else
				{
					// When a batch file exists, the internal batch names are pointed at files in
					// the task folder and saved before the copy runs. The objects-to-migrate name
					// is set only if SPItemsToMigrate.etut exists; the retry name is always set.
					if (File.Exists(this.taskSettings.BatchOptions.BatchFileName))
					{
						if (File.Exists(this.taskPath + "\\SPItemsToMigrate.etut"))
						{
							this.taskSettings.BatchOptions.InternalObjectsToMigrateBatchName = this.taskPath + "\\SPItemsToMigrate.etut";
						}
						this.taskSettings.BatchOptions.InternalRetryBatchName = this.taskPath + "\\SPItemsToRetry.etut";
						this.taskSettings.Save();
					}
					this.RunInteractiveCopy();
				}
				Tools.ApplicationLogService.WriteToLog("ExportTask", "RunTaskResult", this.exportResult.ToString());
				if (this.exportResult == TaskProcessManager.ExportResult.Complete)
				{
					result = RunTaskResult.Success;
				}
				else if (this.exportResult == TaskProcessManager.ExportResult.CompleteWithNonfatalErrors)
				{
					result = RunTaskResult.SucccessWithNonfatalErrors;
				}
				else if (this.exportResult == TaskProcessManager.ExportResult.CouldntContinue || this.exportResult == TaskProcessManager.ExportResult.Undefined)
				{
					result = RunTaskResult.SourceOrDestinationConnectionFailed;
				}
				else if (this.exportResult == TaskProcessManager.ExportResult.InCompleteByEvalLimit)
				{
					result = RunTaskResult.MigrationStoppedByEvalLimit;
				}
				else if (this.exportResult == TaskProcessManager.ExportResult.InCompleteByCancellation)
				{
					result = RunTaskResult.MigrationStoppedByUser;
				}
				// 100% is reported before the item counters are reset, so listeners see the final
				// counts with the completion event.
				this.percentComplete = 100;
				this.RaiseStatusChanged();
				this.processedItems = 0uL;
				this.migratedItems = 0uL;
				this.failedItems = 0uL;
				this.skippedItems = 0uL;
				this.totalItems = 0uL;
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog("ExportTask", "RunTaskResult", new object[]
				{
					this.taskName,
					ex.Message
				});
			}
			Tools.ApplicationLogService.WriteToLog("ExportTask", "RunTaskResult", result.ToString());
			return result;
		}

		/// <summary>
		/// Sets the cancel flag read through IsCancelled, stops the progress timer and cancels
		/// stream-based binary content transfers in progress. It always returns false; any failure
		/// is only logged.
		/// </summary>
		public bool CancelTask()
		{
			try
			{
				this.bCancel = true;
				this.progressTimer.SetEnabled(false);
				this.requestManager.CancelRequest(RequestType.StreamBasedReadWriteOfBinaryDataForContent);
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog(base.GetType().ToString(), MethodBase.GetCurrentMethod().Name, ex.Message);
			}
			return false;
		}

		/// <summary>
		/// A non-empty customName replaces the given text; the result is trimmed either way. For
		/// example, customName "" and text " Report " give "Report".
		/// </summary>
		private string ResolveName(string text)
		{
			string text2 = text;
			if (!string.IsNullOrEmpty(this.customName))
			{
				text2 = this.customName;
			}
			return text2.Trim();
		}

		/// <summary>
		/// Same rule as ResolveName: a non-empty customName wins, and the result is trimmed.
		/// </summary>
		private string ResolveTitle(string text)
		{
			string text2 = text;
			if (!string.IsNullOrEmpty(this.customName))
			{
				text2 = this.customName;
			}
			return text2.Trim();
		}

		/// <summary>
		/// Keeps the first length characters. "abcdef" with 4 gives "abcd"; with 0, a negative
		/// value or 10 it returns "abcdef" unchanged.
		/// </summary>
		private string Truncate(string text, int length)
		{
			if (text.Length <= length || length <= 0)
			{
				return text;
			}
			return text.Substring(0, length);
		}

		/// <summary>
		/// Loads the metadata table from the configured file and sheet, then fills
		/// sourceColumnCollection. ImportAll takes every column; ImportSelected takes the named
		/// columns, and the DataColumnCollection indexer yields null for names not in the table.
		/// Any other option leaves the list empty but still returns true. If loading returns false
		/// without throwing, errMsg keeps its previous value.
		/// </summary>
		private bool CheckMetadataConfiguration()
		{
			try
			{
				if (this.taskSettings.Lookup.GetMetadataTable(this.taskSettings.Lookup.MetadataFile, this.taskSettings.Lookup.MetadataSheet))
				{
					this.errMsg = "";
					this.taskDataTable = this.taskSettings.Lookup.dataTable;
					this.sourceColumnCollection = new List<DataColumn>();
					switch (this.taskSettings.Lookup.MetadataOption)
					{
						case MetadataOptions.ImportAll:
							foreach (DataColumn column in this.taskDataTable.Columns)
							{
								this.sourceColumnCollection.Add(column);
							}
							break;
						case MetadataOptions.ImportSelected:
							foreach (string columnName in this.taskSettings.Lookup.Columns)
							{
								this.sourceColumnCollection.Add(this.taskDataTable.Columns[columnName]);
							}
							break;
					}
					return true;
				}
			}
			catch (Exception ex)
			{
				// On failure the error is counted, and errMsg says either that the file is missing
				// or gives the exception text.
				Tools.ApplicationLogService.WriteToLog("ExportTask", "CheckMetadataConfiguration", ex.Message);
				this.errorCount++;
				if (!File.Exists(this.taskSettings.Lookup.MetadataFile))
				{
					this.errMsg = "The metadata file does not exist.";
				}
				else
				{
					this.errMsg = ex.Message.Trim();
				}
			}
			return false;
		}

		/// <summary>
		/// Paginated variant: it turns Paginate on in the settings before loading, and endPosition
		/// returns whatever the loader wrote, starting from 0. Column selection and error handling
		/// match CheckMetadataConfiguration.
		/// </summary>
		private bool CheckMetadataConfigurationPaginated(out long endPosition)
		{
			endPosition = 0L;
			this.taskSettings.Paginate = true;
			try
			{
				if (this.taskSettings.Lookup.GetMetadataTable(this.taskSettings.Lookup.MetadataFile, this.taskSettings.Lookup.MetadataSheet, out endPosition))
				{
					this.errMsg = "";
					this.taskDataTable = this.taskSettings.Lookup.dataTable;
					this.sourceColumnCollection = new List<DataColumn>();
					switch (this.taskSettings.Lookup.MetadataOption)
					{
						case MetadataOptions.ImportAll:
							foreach (DataColumn column in this.taskDataTable.Columns)
							{
								this.sourceColumnCollection.Add(column);
							}
							break;
						case MetadataOptions.ImportSelected:
							foreach (string columnName in this.taskSettings.Lookup.Columns)
							{
								this.sourceColumnCollection.Add(this.taskDataTable.Columns[columnName]);
							}
							break;
					}
					return true;
				}
			}
			catch (Exception ex)
			{
				Tools.ApplicationLogService.WriteToLog("ExportTask", "CheckMetadataConfigurationPaginated", ex.Message);
				this.errorCount++;
				if (!File.Exists(this.taskSettings.Lookup.MetadataFile))
				{
					this.errMsg = "The metadata file does not exist.";
				}
				else
				{
					this.errMsg = ex.Message.Trim();
				}
			}
			return false;
		}

		/// <summary>
		/// With any retry option other than DoNotRetry, the items come from the user batch file;
		/// with DoNotRetry they come from the internal retry file. totalItemsCount receives the row
		/// count. The missing-file message after an exception always checks the user batch file,
		/// whichever file was read.
		/// </summary>
		private bool CheckBatchFileToRetryConfiguration()
		{
			try
			{
				if (this.taskSettings.retry.option != RetryOption.DoNotRetry)
				{
					if (this.taskSettings.ExportItems.GetItemsTable(this.taskSettings.BatchOptions.BatchFileName, this.taskSettings.BatchOptions.BatchSheetName, out this.totalItemsCount))
					{
						this.retryErrorMessage = "";
						return true;
					}
					this.retryErrorMessage = "Failed to retry listed items";
					Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CheckBatchFileToRetryConfiguration", "Failed to retry listed items");
				}
				else
				{
					if (this.taskSettings.ExportItems.GetItemsTable(this.taskSettings.BatchOptions.InternalItemsToRetryFile, this.taskSettings.BatchOptions.BatchSheetName, out this.totalItemsCount))
					{
						this.retryErrorMessage = "";
						return true;
					}
					this.retryErrorMessage = "Failed to load the items to retry";
					Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CheckBatchFileToRetryConfiguration", "Failed to retry listed items");
				}
			}
			catch (Exception ex)
			{
				this.errorCount++;
				Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "CheckBatchFileToRetryConfiguration", ex.Message);
				if (!File.Exists(this.taskSettings.BatchOptions.BatchFileName))
				{
					this.retryErrorMessage = "The metadata file does not exist.";
				}
				else
				{
					this.retryErrorMessage = ex.Message.Trim();
				}
			}
			return false;
		}

		/// <summary>
		/// True only when a destination server extension was created and reports its export
		/// assembly as running on SharePoint.
		/// </summary>
		private bool HasObjectExportAssembly
		{
			get
			{
				return this.destinationServerExtension != null && this.destinationServerExtension.HasObjectExportAssemblyRunningOnSharePoint;
			}
		}

		/// <summary>
		/// The source extension is created only for a MOSS2007 source when permission migration is
		/// enabled (see CheckSPListConnection), so this also requires that.
		/// </summary>
		private bool CanMigratePermissions
		{
			get
			{
				return this.sourceServerExtension != null && this.taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate;
			}
		}

		/// <summary>
		/// Connects to the web holding url, opens the list, stores the web as the source or
		/// destination web and sets up server extensions. Returns the list, or null when no list is
		/// found or any exception occurs; errorDetails then describes the failure. The web handle
		/// is disposed in the finally block on every path.
		/// </summary>
		private SPList CheckSPListConnection(string url, HttpRequestManager httpRequestManager, TaskProcessManager.SharePointEnvironment env)
		{
			SPWeb spweb = null;
			SPList result = null;
			string text = string.Empty;
			string text2 = "";
			// Trailing slashes and backslashes are removed so the comparison with the web URL
			// below matches when url points at the web itself.
			url = url.TrimEnd(new char[]
			{
				'/',
				'\\'
			});
			SPList result2;
			try
			{
				try
				{
					spweb = httpRequestManager.Connect(url, ref text2);
					spweb.FillInFieldAppend = this.taskSettings.Metadata.FillInFieldAppendType;
					result = spweb.GetList(url);
					if (env == TaskProcessManager.SharePointEnvironment.SourceSharePoint)
					{
						this.sourceWeb = spweb;
					}
					else
					{
						this.destinationWeb = spweb;
					}
					if (env == TaskProcessManager.SharePointEnvironment.SourceSharePoint && string.Equals(spweb.Url, url.Trim(), StringComparison.InvariantCultureIgnoreCase))
					{
						this.isSourceWebUrl = true;
					}
					else if (env == TaskProcessManager.SharePointEnvironment.DestinationSharePoint && string.Equals(spweb.Url, url.Trim(), StringComparison.InvariantCultureIgnoreCase))
					{
						this.isDestinationWebUrl = true;
					}
					if (result != null)
					{
						// For destinations on MOSS2007 or later, any previous extension is
						// replaced and the list is flagged as the drop-off library when its
						// absolute URL equals that library URL, ignoring case. If this fails, the
						// extension is cleared and the list is still returned.
						if (spweb.Version.Family >= SPVersionFamily.MOSS2007 && env == TaskProcessManager.SharePointEnvironment.DestinationSharePoint)
						{
							try
							{
								result.FillInFieldAppend = this.taskSettings.Metadata.FillInFieldAppendType;
								if (this.destinationServerExtension != null)
								{
									this.destinationServerExtension.Dispose();
									this.destinationServerExtension = null;
								}
								this.destinationServerExtension = new ServerExtension(spweb.Url, httpRequestManager, spweb.Version);
								text = this.destinationServerExtension.GetDropOffLibraryUrl(spweb.Url);
								if (result.AbsoluteUrl.Equals(text, StringComparison.InvariantCultureIgnoreCase))
								{
									result.IsDropOffLibrary = true;
								}
								else
								{
									result.IsDropOffLibrary = false;
								}
							}
							catch (Exception ex)
							{
								this.destinationServerExtension = null;
								Tools.ApplicationLogService.WriteToLog("ExportTask", "CheckSPListConn", new object[]
								{
									url,
									spweb.Url,
									ex.Message
								});
							}
						}
						// A source extension is built only for exactly MOSS2007 sources and only
						// when permissions are to be migrated.
						if (spweb.Version.Family == SPVersionFamily.MOSS2007 && env == TaskProcessManager.SharePointEnvironment.SourceSharePoint && this.taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate)
						{
							if (this.sourceServerExtension != null)
							{
								this.sourceServerExtension.Dispose();
								this.sourceServerExtension = null;
							}
							this.sourceServerExtension = new ServerExtension(spweb.Url, httpRequestManager, spweb.Version);
						}
						// For example, DateFormat "dd/MM/yyyy" and TimeFormat "HH:mm" give the
						// mask "dd/MM/yyyy HH:mm".
						result.DateTimeMask = this.taskSettings.Lookup.DateFormat + " " + this.taskSettings.Lookup.TimeFormat;
						result.UserValueType = UserIDQueryType.LoginName;
					}
					else
					{
						// When no list is found, a destination extension is still rebuilt for this
						// web, for either environment, and null is returned.
						if (this.destinationServerExtension != null)
						{
							this.destinationServerExtension.Dispose();
							this.destinationServerExtension = null;
						}
						this.destinationServerExtension = new ServerExtension(spweb.Url, httpRequestManager, spweb.Version);
						result = null;
					}
					result2 = result;
				}
				catch (RemotingException ex2)
				{
					SoapException ex3 = null;
					// Remoting failures set errorCode -1. The details come from the SOAP fault
					// detail text, falling back to the inner or outer exception message.
					this.errorCode = -1;
					this.errorTitle = "Source or Destination connection failed";
					if (ex2.InnerException != null)
					{
						if (typeof(SoapException).Equals(ex2.InnerException.GetType()))
						{
							ex3 = (SoapException)ex2.InnerException;
							this.errorDetails = ex3.Detail.InnerText;
							if (string.IsNullOrEmpty(this.errorDetails))
							{
								this.errorDetails = ex2.InnerException.Message;
							}
						}
						else
						{
							this.errorDetails = ex2.InnerException.Message;
						}
						ex3 = null;
					}
					else if (ex2.Message != null)
					{
						this.errorDetails = ex2.Message;
					}
					result2 = null;
				}
				catch (SoapException ex4)
				{
					// SOAP and other exceptions only fill errorDetails and log; errorCode is not
					// changed in these branches.
					this.errorDetails = ex4.Detail != null ? ex4.Detail.InnerText : ex4.Message;
					Tools.ApplicationLogService.WriteToLog("j8osm", "CheckSPConnections", new object[]
					{
						url,
						this.errorDetails,
						ex4.Message
					});
					result2 = null;
				}
				catch (Exception ex5)
				{
					this.errorDetails = ex5.Message;
					Tools.ApplicationLogService.WriteToLog("j8osm", "CheckSPConnections", new object[]
					{
						url,
						ex5.Message
					});
					result2 = null;
				}
			}
			finally
			{
				if (spweb != null)
				{
					spweb.Dispose();
					spweb = null;
				}
			}
			return result2;
		}

		/// <summary>
		/// Resets the type to Unknown, then asks the SOAP service for the object at url. On an
		/// exception it returns null and errorDetails holds the fault detail or message.
		/// </summary>
		private object CheckSPListPath(string url, HttpRequestManager httpRequestManager, ref RemoteObjectType remoteObjType)
		{
			object result = null;
			try
			{
				remoteObjType = RemoteObjectType.Unknown;
				result = httpRequestManager.Soap.GetRemoteObject(url, ref remoteObjType);
			}
			catch (SoapException ex)
			{
				this.errorDetails = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
				Tools.ApplicationLogService.WriteToLog("j8osm", "checkSPListPath", new object[]
				{
					url,
					this.errorDetails,
					ex.Message
				});
			}
			catch (Exception ex2)
			{
				this.errorDetails = ex2.Message;
				Tools.ApplicationLogService.WriteToLog("j8osm", "checkSPListPath", new object[]
				{
					url,
					ex2.Message
				});
			}
			return result;
		}

		/// <summary>
		/// With both lists open, the column mapper is rebuilt, destination cookies are copied into
		/// it, and the default field values are collected before the mapping tables and field value
		/// collections are built, which depend on that mapper. For an analysis-only run without
		/// both lists, only an analysis-mode mapper is built.
		/// </summary>
		private void FetchDefaultValuesOfDestination(SPWeb spWeb)
		{
			if (this.sourceList != null && this.destinationList != null)
			{
				if (this.columnMapper != null)
				{
					this.columnMapper.Dispose();
					this.columnMapper = null;
				}
				this.srcUrl = this.sourceList.AbsoluteUrl;
				this.destUrl = this.destinationList.AbsoluteUrl;
				this.columnMapper = new ColumnMapper(this.sourceList, this.destinationList, this.taskSettings, this.sourceColumnCollection, this.destinationServerExtension, false, spWeb, this);
				try
				{
					this.UpdateCookieContainer(this.columnMapper, this.destinationCredential, true);
				}
				catch (Exception ex)
				{
					Tools.ApplicationLogService.WriteToLog("ExportTask", "FetchDefaultValuesOfDestination", new object[]
					{
						"|cookieContainer",
						ex.Message
					});
				}
				// Defaults are copied, keyed by internal field name, whenever SharePoint columns
				// are exported at all or the mapper found defaults. A duplicate internal name
				// makes Add throw; that is logged, and the entries added so far remain.
				if (this.taskSettings.Metadata.ExportSharePointColumns != MetadataExportOptions.Never || this.columnMapper.DefaultFieldValues.Count > 0)
				{
					if (this.fieldValueCollection != null)
					{
						this.fieldValueCollection.Clear();
						this.fieldValueCollection = null;
					}
					try
					{
						this.fieldValueCollection = new Dictionary<string, FieldValueImmediateWrapper>();
						foreach (KeyValuePair<SPField, FieldValueImmediateWrapper> keyValuePair in this.columnMapper.DefaultFieldValues)
						{
							this.fieldValueCollection.Add(keyValuePair.Key.InternalName, keyValuePair.Value);
						}
					}
					catch (Exception ex2)
					{
						Tools.ApplicationLogService.WriteToLog("TaskProcessManager", "FetchDefaultValuesOfDestination", new object[]
						{
							"Error in fetching destinationSideFieldsDefaultValues ",
							ex2.Message
						});
					}
				}
				this.CreateMappingTables();
				this.FetchFieldValueCollections();
			}
			else if (this.isAnalysisOnly)
			{
				if (this.columnMapper != null)
				{
					this.columnMapper.Dispose();
					this.columnMapper = null;
				}
				this.columnMapper = new ColumnMapper(this.sourceList, this.destinationList, this.taskSettings, this.sourceColumnCollection, this.destinationServerExtension, this.isAnalysisOnly, spWeb, this);
			}
		}
	}
}
