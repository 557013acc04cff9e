/*
 * Builds the pre-run inventory for a task: for every entry in the content source it resolves a
 * local path and a server path, counts the files, folders and size (in KB) found there, and
 * records the result. The entries come from one of two sources. An Excel workbook is read row by
 * row through an OpenXmlManager; any other content file is read line by line and each line is
 * parsed into a DataRow. Each counted entry is added to _runnerEntries, summed into the
 * _totalSource* fields and passed to ModifySourceStatisticsDetails. On reimport, the amounts
 * already imported are subtracted first, and Sharing tasks also tally rows per site title. The UI
 * is updated after each entry, the loop stops as soon as CanProceed turns false, and a soft cancel
 * leaves _exportResult at TaskNotStarted.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Data;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Model.IO;
using Pelvera.DMS;
using Pelvera.DMS.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.ColumnSettings;
using Pelvera.Windows.Application.Components;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Utils;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.FileSystem.IO;
using Microsoft.SharePoint.Client;
using File = System.IO.File;
using FileAttributes = System.IO.FileAttributes;
using FileInfo = System.IO.FileInfo;
using SPFile = Microsoft.SharePoint.Client.File;
using User = Microsoft.SharePoint.Client.User;
using Pelvera.Dockit.Importing.Transform;
namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
	{
		#region Methods
		#region Process/Pattern calculation of items for processing/scanning

		/// <summary>
		/// Calculation of items for processing. 
		/// </summary>
		private void InventoryProcess()
		{
			// Declared outside both loops, so SiteName keeps the last assigned value for later
			// rows. Only rows of Import, ImportFromXmlFile, ImportFromXMLFileBasedonPermissions or
			// ExportWithMetadata assign it; other task types reuse it or send the empty string to
			// AddEntryDetails.
			string SiteName = string.Empty;
			// Starts from the folder options for import-type tasks. It is then overwritten per row
			// by the site-name check for the task types that read SiteName, and it carries over
			// between rows like SiteName.
			bool IsRootFolder = false;
			// A 1-based entry number passed to the UI, the trace log and AddEntryDetails. It
			// advances once per handled entry, and on a reimport of ImportFromXmlFile or
			// MergeIntoList it is re-seated from the reimport key.
			int index = 1;
			// Wraps the configured text delimiter in the array form RetrieveInventoryRow takes to
			// split each content line.
			string[] sepArr = new string[] { _textDelimiter };

			// Default traversal for rows whose task type never sets it. Like SiteName, it persists
			// across rows, so a row that does not reassign it inherits the previous row's option.
			FolderTraversalOption traversalOption = FolderTraversalOption.AllFilesAndFolders;

			// Distinct site titles seen in Sharing rows; its count becomes _totalUsers.
			List<string> OneDriveSites = new List<string>();
			try
			{
				#region Calculation started in inventory

				// The root-folder flag decides whether the selected folder itself counts as one
				// folder; see the IsRootFolder handling in the directory branch below.
				if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
				{
					IsRootFolder = _taskSettings.FolderOptions.CreateRootFolder;
				}
				// Workbooks get the OpenXml row reader; anything else falls through to the
				// line-based reader in the else branch.
				if (_taskSettings.ContentFileName.EndsWith(ConstantStrings.EXCEL_FILE_EXTENSION, StringComparison.InvariantCultureIgnoreCase))
				{
					// IsPreparation is set before Initialize, and the same manager is also stored
					// on the settings. It is closed only after the row loop finishes normally.
					_openXmlManager = new OpenXmlManager();
					_openXmlManager.IsPreparation = true;
					_openXmlManager.Initialize(_taskSettings.ContentFileName, _taskSettings.ContentSheetName);
					_taskSettings.Manager = _openXmlManager;
					_previousIndex = 0;
					#region Calculation started for each row of file
					// Rows are 1-based and inclusive: with _importSourceCount = 3, rows 1, 2 and 3
					// are read.
					for (int i = 1; i <= _importSourceCount; i++)
					{
						// All per-row counters and texts are reset here so that nothing from the
						// previous row leaks into this row's entry.
						string itemFullPath = string.Empty;
						string fileGroup = string.Empty;
						string itemServerPath = string.Empty;
						string OwnerAndAuthor = string.Empty;
						string HistoryandAudit = string.Empty;
						string Metadata = string.Empty;
						double sourceFiles = 0;
						double sourceFolders = 0;
						double sourceSize = 0;
						bool IsEnabled = false;
						int reimportFolders = 0;
						int reimportFiles = 0;
						double reimportSize = 0;
						DataRow entryRow = null;
						try
						{
							// Any failure from here to the end of the try, including a missing
							// column, is caught by the row-level catch. That row adds no entry,
							// but the UI still updates and index still advances.
							entryRow = RetrieveBatchdataRow(i);
							// On reimport, the row carries an enabled flag plus the folder, file
							// and size totals of the earlier run, so only the difference is
							// counted this time.
							if (_isTaskReimport)
							{
								#region Reimport Calculation
								if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXMLFileBasedonPermissions || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList)
								{
									try
									{
										if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
										{
											// An empty IsEnabled cell counts as enabled. Any other
											// text must parse as a bool: "False" skips the row,
											// while a non-bool value throws into the catch below.
											// That catch only logs, so the row is then counted
											// without a skip and with any offsets parsed before
											// the failure.
											IsEnabled = string.IsNullOrEmpty(entryRow[ImportingColumns.IsEnabled].ToString()) || bool.Parse(entryRow[ImportingColumns.IsEnabled].ToString());
											reimportFolders = int.Parse(entryRow[ImportingColumns.TotalReimporFolders].ToString());
											reimportFiles = int.Parse(entryRow[ImportingColumns.TotalReimporFiles].ToString());
											reimportSize = double.Parse(entryRow[ImportingColumns.TotalReimporSize].ToString());
										}
										else if (_taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList)
										{
											// Pairs the i-th workbook row with the i-th entry of
											// ReimportCollection in enumeration order. A
											// collection shorter than the row count throws here
											// and is logged by the catch below.
											KeyValuePair<int, string[]> collection = _taskSettings.ReimportCollection.ElementAt(i - 1);
											string[] reimportData = _taskSettings.ReimportCollection.ElementAt(i - 1).Value;
											// Only a four-value array is read, in the order
											// enabled, folders, files, size. A value that fails
											// TryParse stays false or 0. A shorter or longer
											// array, or a failed bool, leaves IsEnabled false, so
											// the row is skipped as disabled.
											if (reimportData != null && reimportData.Count() == 4)
											{
												bool.TryParse(reimportData[0], out IsEnabled);
												Int32.TryParse(reimportData[1], out reimportFolders);
												Int32.TryParse(reimportData[2], out reimportFiles);
												double.TryParse(reimportData[3], out reimportSize);
												// Makes the reported entry number follow the
												// collection key rather than the row position; later
												// rows continue counting upward from that key.
												index = collection.Key;
											}
										}
										// A disabled row is still reported to the UI so that
										// progress keeps pace with the row count, but it adds no
										// entry and no totals.
										if (!IsEnabled)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Import Row ID:" + i + " ,ImportValue: is not enabled");
											UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
											index++;
											continue;
										}
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in finding whether row is Reimported or Not for index:" + i + ", error:" + ex.Message);
									}
								}
								#endregion
							}
							// Checked once per row after the reimport check. Returning here leaves
							// the method at once, so only the outer finally runs after it.
							if (!CanProceed)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Operation stopped at:" + i);
								return;
							}

							// The local path is taken as is. The server path is trimmed of
							// whitespace, then of trailing forward slashes, then unescaped: "
							// /lib/docs// " becomes "/lib/docs" before UnescapeDataString runs.
							itemFullPath = entryRow[ImportingColumns.ItemFullPath].ToString();
							itemServerPath = UnescapeDataString(entryRow[ImportingColumns.ItemServerPath].ToString().Trim().TrimEnd(ConstantStrings.FORWARDSLASH_CHARACTER));

							if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
							{
								string updatedpath = string.Empty;
								// RetriveFolderTraversal returns both a traversal option and a
								// rewritten path through the ref argument. The rewritten path
								// replaces the original for the existence checks and counting
								// below.
								traversalOption = RetriveFolderTraversal(itemFullPath, ref updatedpath);
								itemFullPath = updatedpath;
							}
							#region Row value's Processing
							// A row with an empty local or server path is neither counted nor
							// added as an entry. It still counts toward UI progress.
							if (!string.IsNullOrEmpty(itemFullPath) && !string.IsNullOrEmpty(itemServerPath))
							{
								// ImportFromXMLFileBasedonPermissions and MergeIntoList appear in
								// both tests. Because this is an else-if,
								// ImportFromXMLFileBasedonPermissions takes this first branch
								// only, and MergeIntoList takes only the second.
								if (_taskType == TaskType.ExportWithMetadata || _taskType == TaskType.Import || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
								{
									// A null site name falls back to ROOTLOCATION and is never
									// treated as root. A site name equal to FORWARDSLASH, compared
									// case-insensitively, marks the row as root. The
									// StructureSelection text then picks the traversal option,
									// replacing the one RetriveFolderTraversal returned.
									SiteName = DBNull.Value.Equals(entryRow[ImportingColumns.SiteName]) ? ConstantStrings.ROOTLOCATION : entryRow[ImportingColumns.SiteName].ToString();
									IsRootFolder = DBNull.Value.Equals(entryRow[ImportingColumns.SiteName]) ? false : string.Equals(entryRow[ImportingColumns.SiteName].ToString(), ConstantStrings.FORWARDSLASH, StringComparison.InvariantCultureIgnoreCase);
									fileGroup = DBNull.Value.Equals(entryRow[ImportingColumns.StructureSelection]) ? "" : entryRow[ImportingColumns.StructureSelection].ToString();
									traversalOption = GetFolderTraversalValue(fileGroup);
								}

								else if (_taskType == TaskType.ExportWithMetadataAndSecurity || _taskType == TaskType.ImportFromXMLFileBasedonPermissions || _taskType == TaskType.ExportBasedonPermissions || _taskType == TaskType.MergeIntoList)
								{
									// These three columns are optional. IndexOf returns -1 when a
									// column is absent, so the value stays empty instead of the
									// indexer throwing.
									if (entryRow.Table.Columns.IndexOf(ImportingColumns.OwnerandAuthor) != -1)
									{
										OwnerAndAuthor = DBNull.Value.Equals(entryRow[ImportingColumns.OwnerandAuthor]) ? "" : entryRow[ImportingColumns.OwnerandAuthor].ToString();
									}
									if (entryRow.Table.Columns.IndexOf(ImportingColumns.HistoryandAudit) != -1)
									{
										HistoryandAudit = DBNull.Value.Equals(entryRow[ImportingColumns.HistoryandAudit]) ? "" : entryRow[ImportingColumns.HistoryandAudit].ToString();
									}
									if (entryRow.Table.Columns.IndexOf(ImportingColumns.Metadata) != -1)
									{
										Metadata = DBNull.Value.Equals(entryRow[ImportingColumns.Metadata]) ? "" : entryRow[ImportingColumns.Metadata].ToString();
									}
								}
								#region Source Calculations
								// A single file counts as one file with its own length as the
								// size. Folder counts stay 0.
								if (Pelvera.Dockit.Importing.Model.IO.File.Exists(itemFullPath))
								{
									// System files are skipped completely: no trace, no entry and
									// no totals, only the progress update.
									if (Pelvera.Dockit.Importing.Model.IO.File.IsSystemFile(itemFullPath))
									{
										UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
										index++;
										continue;
									}
									sourceFiles++;
									sourceSize = GetSizeFromBytesToKB(Pelvera.Dockit.Importing.Model.IO.File.GetFileLength(itemFullPath));
									// In the workbook branch this trace call has no Sharing check,
									// unlike the directory case below.
									TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, sourceSize);
								}
								else if (Pelvera.Dockit.Importing.Model.IO.Directory.Exists(itemFullPath))
								{
									// DirectoryInfo is built only when IsExitsPathMaxLimit reports
									// false. Otherwise it stays null, and every traversal option
									// below counts through the Model.IO helpers instead of
									// System.IO.
									DirectoryInfo directoryInfoObj = null;
									try
									{
										if (!Pelvera.Dockit.Importing.Model.IO.Directory.IsExitsPathMaxLimit(itemFullPath))
										{
											directoryInfoObj = new DirectoryInfo(itemFullPath);
										}
									}
									catch (Exception ex)
									{
										// Each failure kind is only logged. directoryInfoObj stays
										// null, so counting still happens through the helper
										// branch.
										if (ex is UnauthorizedAccessException)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Unauthorized access exception in retrieving folders information for index:" + index + ", error:" + ex.Message);
										}
										else if (ex is System.Security.SecurityException)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Security exception in retrieving folders information for index:" + index + ", error:" + ex.Message);
										}
										else if (ex is PathTooLongException)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Path too long exception in retrieving folders information for index:" + index + ", error:" + ex.Message);
										}
										else
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "DirectoryInfo creation error for index:" + index + ", error:" + ex.Message);
										}
									}

									// System directories are dropped the same way as system files.
									if (Pelvera.Dockit.Importing.Model.IO.Directory.IsSystemDirectory(itemFullPath))
									{
										UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
										index++;
										continue;
									}
									// When the row is a root folder, the selected folder itself
									// counts as one. Example: a root folder with 3 non-system
									// subfolders gives sourceFolders = 1 + 3 = 4 in the entry and
									// totals, while the trace log receives 4 - 1 = 3.
									if (IsRootFolder)
									{
										sourceFolders++;
									}
									if (traversalOption == FolderTraversalOption.AllFilesAndFolders)
									{
										if (directoryInfoObj != null)
										{
											try
											{
												// Files and folders at every depth are counted,
												// leaving out items with the System attribute. Files
												// are assigned rather than added, while folders are
												// added to the root count. The size comes from a
												// second enumeration of the same tree.
												FileInfo[] fileInfoObjs = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
												DirectoryInfo[] directoryInfoObjs = directoryInfoObj.GetDirectories(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
												sourceFolders = sourceFolders + directoryInfoObjs.Length;
												sourceFiles = fileInfoObjs.Length;
												sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System).Sum(file => file.Length));
											}
											catch (Exception Ex)
											{
												// Access, security and long-path failures recount
												// the whole tree through the helpers, which return
												// the matched paths and a byte total through the out
												// parameter. Other errors are only logged, and the
												// counts keep whatever was set before the try.
												if (Ex is UnauthorizedAccessException || Ex is System.Security.SecurityException || Ex is PathTooLongException)
												{
													long totalSize = 0;
													List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out totalSize);
													List<string> directories = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
													sourceFolders = sourceFolders + directories.Count();
													sourceFiles = subFoleders.Count();
													sourceSize = GetSizeFromBytesToKB(totalSize);
												}
												else
												{
													ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating AllFilesAndFolders for index:" + index + ", error:" + Ex.Message);
												}
											}
										}
										else
										{
											// Helper-based count used when the path was too long
											// for DirectoryInfo or its construction failed.
											long sourceBytes = 0;
											List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out sourceBytes);
											List<string> directories = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
											sourceFolders += directories.Count();
											sourceFiles = subFoleders.Count();
											sourceSize = GetSizeFromBytesToKB(sourceBytes);
										}
									}
									else if (traversalOption == FolderTraversalOption.FilesOnly)
									{
										if (directoryInfoObj != null)
										{
											try
											{
												// FilesOnly counts files and size at every depth.
												// sourceFolders stays at the root count of 0 or 1.
												sourceFiles = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray().Length;
												sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length));
											}
											catch (Exception Ex)
											{
												if (Ex is UnauthorizedAccessException || Ex is System.Security.SecurityException || Ex is PathTooLongException)
												{
													long fileSize = 0;
													sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out fileSize).Count();
													sourceSize = GetSizeFromBytesToKB(fileSize);
												}
												else
												{
													ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating FilesOnly:" + index + ", error:" + Ex.Message);
												}
											}
										}
										else
										{
											long fileSize = 0;
											sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out fileSize).Count();
											sourceSize = GetSizeFromBytesToKB(fileSize);
										}
									}
									else if (traversalOption == FolderTraversalOption.FoldersOnly)
									{
										if (directoryInfoObj != null)
										{
											try
											{
												// FoldersOnly adds only subfolders at every depth.
												// Files and size stay 0 for this row.
												DirectoryInfo[] directoryInfoObjs = directoryInfoObj.GetDirectories(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
												sourceFolders += directoryInfoObjs.Length;
											}
											catch (Exception Ex)
											{
												if (Ex is UnauthorizedAccessException || Ex is System.Security.SecurityException || Ex is PathTooLongException)
												{
													List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
													sourceFolders += subFoleders.Count();
												}
												else
												{
													ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating FoldersOnly:" + index + ", error:" + Ex.Message);
												}
											}
										}
										else
										{
											List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
											sourceFolders += subFoleders.Count();
										}
									}
									else if (traversalOption == FolderTraversalOption.TopLevelFilesOnly)
									{
										if (directoryInfoObj != null)
										{
											try
											{
												// TopLevelFilesOnly counts only files directly
												// inside the folder, so files in subfolders add
												// neither count nor size.
												sourceFiles = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray().Length;
												sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)); ;
											}
											catch (Exception Ex)
											{
												if (Ex is UnauthorizedAccessException || Ex is System.Security.SecurityException || Ex is PathTooLongException)
												{
													long fileSize = 0;
													sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.TopDirectoryOnly, out fileSize).Count();
													sourceSize = GetSizeFromBytesToKB(fileSize);
												}
												else
												{
													ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating TopLevelFilesOnly:" + index + ", error:" + Ex.Message);
												}
											}
										}
										else
										{
											long fileSize = 0;
											sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.TopDirectoryOnly, out fileSize).Count();
											sourceSize = GetSizeFromBytesToKB(fileSize);
										}
									}
									// Sharing tasks write no trace entry. Other task types trace
									// with the root folder taken out of the folder count.
									if (_taskType != TaskType.Sharing)
									{
										if (IsRootFolder)
										{
											TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders - 1, sourceSize);
										}
										else
										{
											TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, sourceSize);
										}
									}
								}
								#endregion

								#region Adding Source information to Preview Datatable.
								// Only the difference from the earlier run is recorded. Example:
								// 10 files now and 4 reimported gives 6. If the source has shrunk
								// since then, the result goes negative.
								if (_isTaskReimport)
								{
									sourceFiles = sourceFiles - reimportFiles;
									sourceFolders = sourceFolders - reimportFolders;
									sourceSize = sourceSize - reimportSize;
								}

								// The per-entry record and the running totals use the same net
								// values, so the totals always equal the sum of the added entries.
								_runnerEntries.AddEntryDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, SiteName, fileGroup, sourceSize, HistoryandAudit, OwnerAndAuthor, Metadata);
								_totalSourceFiles += sourceFiles;
								_totalSourceFolders += sourceFolders;
								_totalSourceSize += sourceSize;
								ModifySourceStatisticsDetails(itemServerPath, sourceFiles, sourceFolders, sourceSize);

								#endregion
							}
							#endregion
						}
						catch (Exception Ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in retrieving file data for index:" + index + ", error:" + Ex.Message);
						}
						// Outside the row try, so progress and numbering advance even for rows
						// that failed.
						UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
						index++;
					}
					// Reached only when the row loop runs to the end; the CanProceed return
					// bypasses it.
					if (_openXmlManager != null)
					{
						_openXmlManager.Close();
					}
					#endregion
				}
				else
				{
					// A 1-based line number kept apart from index. It keys ReimportCollection and
					// is advanced on every path, including skipped lines, so it always matches the
					// position in Lines.
					int contentFileLoopIndex = 1;
					var Lines = _taskSettings.GetFileLines(_taskSettings.ContentFileName);
					var records = ((IReadPage)_taskSettings).ContentTable;
					#region Calculation started for each Line
					foreach (string line in Lines)
					{
						string itemFullPath = string.Empty;
						string fileGroup = string.Empty;
						string itemServerPath = string.Empty;
						string OwnerAndAuthor = string.Empty;
						string HistoryandAudit = string.Empty;
						string Metadata = string.Empty;
						double sourceFiles = 0;
						double sourceFolders = 0;
						double sourceSize = 0;
						bool IsEnabled = false;
						int reimportFolders = 0;
						int reimportFiles = 0;
						double reimportSize = 0;
						DataRow entryRow = null;

						try
						{
							// For these two task types, only lines whose number is a key in
							// ReimportCollection are read, even outside a reimport. Other lines
							// are passed over without a UI update and without advancing index.
							if (_taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList)
							{
								if (_taskSettings.ReimportCollection.ContainsKey(contentFileLoopIndex))
								{
									entryRow = RetrieveInventoryRow(line, sepArr);
								}
								else
								{
									contentFileLoopIndex++;
									continue;
								}
							}
							else
							{
								// Each content line is split by the delimiter array into a DataRow
								// with the importing columns.
								entryRow = RetrieveInventoryRow(line, sepArr);
							}

							if (_isTaskReimport)
							{
								#region Reimport Calculation
								if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXMLFileBasedonPermissions || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList)
								{
									try
									{
										if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
										{
											// Same rule as the workbook branch: an empty flag
											// means enabled, and unparsable text throws into the
											// logging catch without skipping the line.
											IsEnabled = string.IsNullOrEmpty(entryRow[ImportingColumns.IsEnabled].ToString()) || bool.Parse(entryRow[ImportingColumns.IsEnabled].ToString());
											reimportFolders = Int32.Parse(entryRow[ImportingColumns.TotalReimporFolders].ToString());
											reimportFiles = Int32.Parse(entryRow[ImportingColumns.TotalReimporFiles].ToString());
											reimportSize = double.Parse(entryRow[ImportingColumns.TotalReimporSize].ToString());
										}
										else if (_taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList)
										{
											string[] reimportData = _taskSettings.ReimportCollection[contentFileLoopIndex];
											if (reimportData != null && reimportData.Count() == 4)
											{
												bool.TryParse(reimportData[0], out IsEnabled);
												Int32.TryParse(reimportData[1], out reimportFolders);
												Int32.TryParse(reimportData[2], out reimportFiles);
												double.TryParse(reimportData[3], out reimportSize);
												index = contentFileLoopIndex;
											}
										}
										// Both counters advance on a skip so that the line number
										// stays aligned with Lines.
										if (!IsEnabled)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Import Row ID:" + index + " ,ImportValue: is not enabled");
											UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
											index++;
											contentFileLoopIndex++;
											continue;
										}
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in finding whether row is Reimported or Not for index:" + contentFileLoopIndex + ", error:" + ex.Message);
									}
								}
								#endregion
							}

							// Stops the whole method between lines. Lines already added stay in
							// the entries and totals.
							if (!CanProceed)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Operation stopped at:" + index);
								return;
							}

							itemFullPath = entryRow[ImportingColumns.ItemFullPath].ToString();
							itemServerPath = UnescapeDataString(entryRow[ImportingColumns.ItemServerPath].ToString().Trim().TrimEnd(ConstantStrings.FORWARDSLASH_CHARACTER));

							if (_taskType == TaskType.Import || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.MergeIntoList || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
							{
								string updatedpath = string.Empty;
								traversalOption = RetriveFolderTraversal(itemFullPath, ref updatedpath);
								itemFullPath = updatedpath;
							}

							#region Row value's Processing

							if (!string.IsNullOrEmpty(itemFullPath) && !string.IsNullOrEmpty(itemServerPath))
							{
								// Column reads have their own try here, so a failed read is logged
								// and counting still proceeds with the values read so far.
								try
								{
									if (_taskType == TaskType.ExportWithMetadata || _taskType == TaskType.Import || _taskType == TaskType.ImportFromXmlFile || _taskType == TaskType.ImportFromXMLFileBasedonPermissions)
									{
										SiteName = DBNull.Value.Equals(entryRow[ImportingColumns.SiteName]) ? ConstantStrings.ROOTLOCATION : entryRow[ImportingColumns.SiteName].ToString();
										IsRootFolder = DBNull.Value.Equals(entryRow[ImportingColumns.SiteName]) ? false : string.Equals(entryRow[ImportingColumns.SiteName].ToString(), ConstantStrings.FORWARDSLASH, StringComparison.InvariantCultureIgnoreCase);
										fileGroup = DBNull.Value.Equals(entryRow[ImportingColumns.StructureSelection]) ? "" : entryRow[ImportingColumns.StructureSelection].ToString();
										traversalOption = GetFolderTraversalValue(fileGroup);
									}
									else if (_taskType == TaskType.ExportWithMetadataAndSecurity || _taskType == TaskType.ImportFromXMLFileBasedonPermissions || _taskType == TaskType.ExportBasedonPermissions || _taskType == TaskType.MergeIntoList)
									{
										if (entryRow.Table.Columns.IndexOf(ImportingColumns.OwnerandAuthor) != -1)
										{
											OwnerAndAuthor = DBNull.Value.Equals(entryRow[ImportingColumns.OwnerandAuthor]) ? "" : entryRow[ImportingColumns.OwnerandAuthor].ToString();
										}
										if (entryRow.Table.Columns.IndexOf(ImportingColumns.HistoryandAudit) != -1)
										{
											HistoryandAudit = DBNull.Value.Equals(entryRow[ImportingColumns.HistoryandAudit]) ? "" : entryRow[ImportingColumns.HistoryandAudit].ToString();
										}
										if (entryRow.Table.Columns.IndexOf(ImportingColumns.Metadata) != -1)
										{
											Metadata = DBNull.Value.Equals(entryRow[ImportingColumns.Metadata]) ? "" : entryRow[ImportingColumns.Metadata].ToString();
										}
									}
								}
								catch (Exception ex)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Reading File Data Error for index:" + index + ", error:" + ex.Message);
								}

								// Counting failures are logged, and the entry is still added below
								// with whatever counts were reached.
								try
								{
									#region Source Calculations
									if (Pelvera.Dockit.Importing.Model.IO.File.Exists(itemFullPath))
									{
										if (Pelvera.Dockit.Importing.Model.IO.File.IsSystemFile(itemFullPath))
										{
											UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
											index++;
											contentFileLoopIndex++;
											continue;
										}
										sourceFiles++;
										sourceSize = GetSizeFromBytesToKB(Pelvera.Dockit.Importing.Model.IO.File.GetFileLength(itemFullPath));
										// As in the directory case, no trace entry is written for
										// Sharing.
										if (_taskType != TaskType.Sharing)
											TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, sourceSize);
									}
									else if (Pelvera.Dockit.Importing.Model.IO.Directory.Exists(itemFullPath))
									{
										// Same guarded DirectoryInfo creation as in the workbook
										// branch. A null result routes the counting to the helper
										// methods.
										DirectoryInfo directoryInfoObj = null;
										try
										{
											if (!Pelvera.Dockit.Importing.Model.IO.Directory.IsExitsPathMaxLimit(itemFullPath))
											{
												directoryInfoObj = new DirectoryInfo(itemFullPath);
											}
										}
										catch (Exception ex)
										{
											if (ex is PathTooLongException)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Path Too Long Exception in retrieving folders information for index:" + index + ", error:" + ex.Message);
											}
											else if (ex is System.Security.SecurityException || ex is UnauthorizedAccessException)
											{
												// Security and access failures use the logger
												// overload with the shared DirectoryInfo message and
												// the line number as separate arguments.
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), ConstantStrings.DIRECTORYINFO_SECURITY_EXCEPTION_MESSAGE, "Error in line No:" + index, ex.Message);
											}
											else
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), ConstantStrings.DIRECTORYINFO_SECURITY_EXCEPTION_MESSAGE, "Error in index:" + index, ex.Message);
											}
										}

										// System directories are skipped without an entry. Both
										// counters still advance.
										if (Pelvera.Dockit.Importing.Model.IO.Directory.IsSystemDirectory(itemFullPath))
										{
											UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
											index++;
											contentFileLoopIndex++;
											continue;
										}
										// Root counts the selected folder itself; the trace call
										// below subtracts it again.
										if (IsRootFolder)
										{
											sourceFolders++;
										}
										if (traversalOption == FolderTraversalOption.AllFilesAndFolders)
										{
											if (directoryInfoObj != null)
											{
												try
												{
													// Same all-depth count as the workbook branch,
													// except that the size query also requires a parent
													// directory.
													FileInfo[] fileInfoObjs = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
													DirectoryInfo[] directoryInfoObjs = directoryInfoObj.GetDirectories(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
													sourceFolders = sourceFolders + directoryInfoObjs.Length;
													sourceFiles = fileInfoObjs.Length;
													sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length));
												}
												catch (Exception ex)
												{
													// Access, security and long-path failures fall back
													// to a full helper-based recount. Any other error
													// leaves the counts from before the try.
													if (ex is UnauthorizedAccessException || ex is System.Security.SecurityException || ex is PathTooLongException)
													{
														long totalSize = 0;
														List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out totalSize);
														List<string> directories = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
														sourceFolders = sourceFolders + directories.Count();
														sourceFiles = subFoleders.Count();
														sourceSize = GetSizeFromBytesToKB(totalSize);
													}
													else
													{
														ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating sizes from AllFilesAndFolders option error:" + ex.Message);
													}
												}
											}
											else
											{
												// Helper-based count used when DirectoryInfo was not
												// created.
												long sourceBytes = 0;
												List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out sourceBytes);
												List<string> directories = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
												sourceFolders = sourceFolders + directories.Count();
												sourceFiles = subFoleders.Count();
												sourceSize = GetSizeFromBytesToKB(sourceBytes);
											}
										}
										else if (traversalOption == FolderTraversalOption.FilesOnly)
										{
											if (directoryInfoObj != null)
											{
												try
												{
													// Files and size only, at every depth.
													sourceFiles = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray().Length;
													sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length));
												}
												catch (Exception ex)
												{
													if (ex is UnauthorizedAccessException || ex is System.Security.SecurityException || ex is PathTooLongException)
													{
														long fileSize = 0;
														sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out fileSize).Count();
														sourceSize = GetSizeFromBytesToKB(fileSize);
													}
													else
													{
														ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating sizes for FilesOnly for index:" + index + ", error:" + ex.Message);
													}
												}
											}
											else
											{
												long fileSize = 0;
												sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.AllDirectories, out fileSize).Count();
												sourceSize = GetSizeFromBytesToKB(fileSize);
											}
										}
										else if (traversalOption == FolderTraversalOption.FoldersOnly)
										{
											if (directoryInfoObj != null)
											{
												try
												{
													// Subfolders only, added on top of the root count.
													DirectoryInfo[] directoryInfoObjs = directoryInfoObj.GetDirectories(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
													sourceFolders = sourceFolders + directoryInfoObjs.Length;
												}
												catch (Exception ex)
												{
													if (ex is UnauthorizedAccessException || ex is System.Security.SecurityException || ex is PathTooLongException)
													{
														List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
														sourceFolders = sourceFolders + subFoleders.Count();
													}
													else
													{
														ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating FoldersOnly for index" + index + ", error:" + ex.Message);
													}
												}
											}
											else
											{
												List<string> subFoleders = Pelvera.Dockit.Importing.Model.IO.Directory.GetFolders(itemFullPath, System.IO.SearchOption.AllDirectories);
												sourceFolders = sourceFolders + subFoleders.Count();
											}
										}
										else if (traversalOption == FolderTraversalOption.TopLevelFilesOnly)
										{
											if (directoryInfoObj != null)
											{
												try
												{
													// Only files directly in the folder are counted.
													sourceFiles = directoryInfoObj.GetFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray().Length;
													sourceSize = GetSizeFromBytesToKB(new DirectoryInfo(itemFullPath).EnumerateFiles(ConstantStrings.IMPORTINGFILES_SEARCHPATTERN, System.IO.SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)); ;
												}
												catch (Exception ex)
												{
													if (ex is UnauthorizedAccessException || ex is System.Security.SecurityException || ex is PathTooLongException)
													{
														long fileSize = 0;
														sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.TopDirectoryOnly, out fileSize).Count();
														sourceSize = GetSizeFromBytesToKB(fileSize);
													}
													else
													{
														ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calculating TopLevelFilesOnly:" + index + ", error:" + ex.Message);
													}
												}
											}
											else
											{
												long fileSize = 0;
												sourceFiles = Pelvera.Dockit.Importing.Model.IO.File.GetFiles(itemFullPath, System.IO.SearchOption.TopDirectoryOnly, out fileSize).Count();
												sourceSize = GetSizeFromBytesToKB(fileSize);
											}
										}
										// The trace for non-Sharing tasks reports the folder count
										// without the root folder.
										if (_taskType != TaskType.Sharing)
										{
											if (IsRootFolder)
											{
												TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders - 1, sourceSize);
											}
											else
											{
												TrackItemsTraceLoggerDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, sourceSize);
											}
										}
									}
								}
								catch (Exception ex)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in calcualting statistics for index:" + index + ", error:" + ex.Message);
								}
								#endregion
								#region Adding Source information to Preview Datatable.
								// Net counts as in the workbook branch; the values can go negative
								// if the source has shrunk.
								if (_isTaskReimport)
								{
									sourceFiles = sourceFiles - reimportFiles;
									sourceFolders = sourceFolders - reimportFolders;
									sourceSize = sourceSize - reimportSize;
								}
								_runnerEntries.AddEntryDetails(index, itemFullPath, itemServerPath, sourceFiles, sourceFolders, SiteName, fileGroup, sourceSize, HistoryandAudit, OwnerAndAuthor, Metadata);
								_totalSourceFiles += sourceFiles;
								_totalSourceFolders += sourceFolders;
								_totalSourceSize += sourceSize;
								// Sharing rows are tallied per site title. Trailing delimiter
								// characters are trimmed from the title, and every character of
								// Delimeter is trimmed. Example: with ";" as the delimiter,
								// "SiteA;" and "SiteA;;" both count under "SiteA", taking its
								// tally from 1 to 2.
								if (_taskType == TaskType.Sharing)
								{
									if (!DBNull.Value.Equals(entryRow[ImportingColumns.SharingSiteTitle]))
									{
										// The tally dictionary is created on the first Sharing row
										// that has a non-null title and is kept on the instance
										// afterwards.
										if (_OneDrive == null)
										{
											_OneDrive = new Dictionary<string, int>();
										}
										if (!string.IsNullOrEmpty(entryRow[ImportingColumns.SharingSiteTitle].ToString()))
										{
											string OneDriveOwner = string.Empty;
											OneDriveOwner = entryRow[ImportingColumns.SharingSiteTitle].ToString().TrimEnd(Delimeter.ToCharArray());
											int value = 0;
											if (_OneDrive.TryGetValue(OneDriveOwner, out value))
											{
												_OneDrive[OneDriveOwner] = value + 1;
											}
											else
											{
												_OneDrive.Add(OneDriveOwner, value + 1);
											}
											// The title is added only once; the comparison is
											// case-sensitive, so "SiteA" and "sitea" count as two
											// sites.
											if (OneDriveSites.Where(site => string.Equals(site, OneDriveOwner)).Count() == 0)
											{
												OneDriveSites.Add(entryRow[ImportingColumns.SharingSiteTitle].ToString().TrimEnd(Delimeter.ToCharArray()));
											}
										}
									}
								}
								// Reassigned after each counted line, so it always holds the
								// distinct sites seen so far. For non-Sharing tasks the list stays
								// empty and this is 0.
								_totalUsers = OneDriveSites.Count();
								ModifySourceStatisticsDetails(itemServerPath, sourceFiles, sourceFolders, sourceSize);
								#endregion
							}
							#endregion
						}
						catch (Exception Ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), "Error in retrieving file data for index:" + index + ", error:" + Ex.Message);
						}
						finally
						{
							// Runs on every exit from the try, including continue, so no row
							// object outlives its line.
							entryRow = null;
						}
						// Reached for failed lines as well, keeping progress in step with the
						// lines read.
						UpdateRunnerUI(InventoriesProcessed, index, UIUpdateState.Calculation);
						index++;
						contentFileLoopIndex++;
					}
					#endregion
				}
				#endregion
			}
			catch (Exception Ex)
			{
				// Failures outside the per-entry handlers, such as opening the workbook or reading
				// the content file, end the inventory. Entries added up to that point are kept.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationUtil.CallingApplicationName, MethodBase.GetCurrentMethod(), Ex.Message);
				return;
			}
			finally
			{
				// Runs on every exit, including the CanProceed return, so a soft cancel always
				// leaves the result at TaskNotStarted.
				if (IsTaskSoftCancelSignaled)
				{
					_exportResult = ExportResult.TaskNotStarted;
				}
			}
		}
		#endregion
		#endregion
	}
}
