/*
 * Runs a pre-import calculation pass and wraps up the reports afterwards. IsComplete creates the
 * per-run collections, points FormatSource at the source chosen by Method, records totalRows,
 * optionally loads metadata, prepares the status file and initializes the three report writers.
 * ProcessImportEntries relies on that state: it walks either spreadsheet rows or enumerated
 * directory entries, works out file, folder and kilobyte totals per entry, writes each into
 * amountReport, and aggregates them per destination in metricsList through AccumulateItemTotals.
 * Execute then sets report paths, saves the reports, releases streams and derives exportResult.
 * Most failures are logged and absorbed so that one bad entry does not stop the pass.
 */
using System;
using System.IO;
using System.Data;
using System.Linq;
using System.Net;
using System.Collections.Generic;

using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;

using Contracts;
using App.Importing.Contracts;
using Export.Data;

using Pelvera.Dockit.Importing.ProcessManagement;
namespace App.Importing
{
 public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, IImportStatus, IFolderImporter
  {

/// <summary>
/// Counts what each source entry would import and records it. Spreadsheet sources are read row by
/// row from 1 to totalRows; other sources are enumerated through FormatSource.EnumerateEntries.
/// Both branches apply the same per-entry steps: optional discovery offsets, a cancel check, path
/// clean-up, metadata reads, counting, then reporting.
/// </summary>
private void ProcessImportEntries()
			{
				// These four are declared outside the loops, so they carry over between entries.
				// In Analysis and Strategy modes they are set once from FormatSource.Options and
				// are not reset per row, so extractedValue stays empty. In FileSystem and
				// FileShare modes they are overwritten on every entry that reaches the metadata
				// step.
				string extractedValue = string.Empty;
				bool valueAssigned = false;
				// startingRow is the 1-based number used for records, progress and log lines. It
				// advances for every entry that is counted, skipped by discovery or fails, but not
				// for filesystem entries that the Strategy filter drops.
				int startingRow = 1;
				// A one-element array holding excludedExtension, handed to CreateDataRow for every
				// enumerated entry.
				string[] nonIncludableExtensions = new string[] { excludedExtension };
				IEnumerable<string> dirEntries = null;


				string defaultFolderPath = string.Empty;
				FolderTraversalOption folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
				try
				{
					// For Analysis and Strategy, one traversal choice applies to the whole pass,
					// and the first true option wins in the order shown. For example, FoldersOnly
					// and TopLevelFilesOnly both set gives FoldersOnly; no flag set gives
					// FilesOnly. IncludeRootFolder decides whether the entry folder itself counts
					// as one folder.
					if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
					{
						valueAssigned = FormatSource.Options.IncludeRootFolder;
						if (FormatSource.Options.FoldersOnly)
						{
							folderTraversalOption = FolderTraversalOption.FoldersOnly;
						}
						else if (FormatSource.Options.TopLevelFilesOnly)
						{
							folderTraversalOption = FolderTraversalOption.TopLevelFilesOnly;
						}
						else if (FormatSource.Options.AllFilesAndFolders)
						{
							folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
						}
						else if (FormatSource.Options.NoTraversal)
						{
							folderTraversalOption = FolderTraversalOption.None;
						}
						else
						{
							folderTraversalOption = FolderTraversalOption.FilesOnly;
						}
					}

					// The extension check ignores case, so a path ending in an upper-case
					// spreadsheet extension still takes the workbook branch. Any other path is
					// treated as an enumerable listing.
					if (FormatSource.SourcePath.EndsWith(ImportMessages.SpreadsheetExtension(), StringComparison.InvariantCultureIgnoreCase))
					{

						#region Excel

						// The workbook is opened in preparation mode on the configured sheet. It
						// is installed as FormatSource.Reader before the loop calls
						// ReadRowByIndex.
						workbookManager = new OpenXmlManager();
						workbookManager.IsPreparation = true;
						workbookManager.Initialize(FormatSource.SourcePath, FormatSource.SheetName);

						FormatSource.Reader = workbookManager;
						rowCounter = 0;

						// The bound is inclusive, so a totalRows of 3 reads rows 1, 2 and 3.
						for (int row = 1; row <= totalRows; row++)
						{
							// Per-row values are reset here so that counts, sizes and discovery
							// offsets from one row never leak into the next.
							string sourceDocumentPath = string.Empty;
							string destinationDocumentPath = string.Empty;
							string documentCreateBy = string.Empty;
							string documentModifiedBy = string.Empty;
							string documentLibraryPath = string.Empty;
							double filesCount = 0;
							double foldersCount = 0;
							double documentSize = 0;
							bool valueParsedSuccessfully = false;
							int processedFiles = 0;
							int processedFolders = 0;
							double parsedDocumentSize = 0;
							DataRow dataRow = null;

							try
							{
								dataRow = ReadRowByIndex(row);

								// In discovery mode, the amounts already processed for this entry
								// are read first so that only the remainder is counted later. A
								// status that is not successful skips the entry entirely.
								if (Discovery)
								{

									#region Discovery

									if (ImportMessages.FileShareModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
									{
										try
										{
											if (ImportMessages.FileShareModuleName() == Method)
											{
												// An empty status column counts as success. Any
												// other text must parse as true or false (ignoring
												// case), or bool.Parse throws. That exception lands
												// in the catch below, the skip check is bypassed,
												// and the row is counted with zero offsets.
												valueParsedSuccessfully = string.IsNullOrEmpty(dataRow[ImportMessages.CalculationStatusColumn()].ToString()) || bool.Parse(dataRow[ImportMessages.CalculationStatusColumn()].ToString());
												processedFiles = int.Parse(dataRow[ImportMessages.ProcessedFilesColumn()].ToString());
												processedFolders = int.Parse(dataRow[ImportMessages.ProcessedFoldersColumn()].ToString());
												parsedDocumentSize = double.Parse(dataRow[ImportMessages.ProcessedSizeColumn()].ToString());
											}
											else if (ImportMessages.StrategyModuleName() == Method)
											{
												// The row's strategy values are taken by position,
												// using row - 1 on the dictionary's enumeration
												// order. Exactly four strings are expected: status,
												// files, folders, size. Any other shape leaves the
												// status false, so the row is skipped. Values that
												// fail TryParse fall back to false or 0.
												string[] extractedValueArray = FormatSource.StrategyRows.ElementAt(row - 1).Value;
												if (extractedValueArray != null && extractedValueArray.Count() == 4)
												{
													bool.TryParse(extractedValueArray[0], out valueParsedSuccessfully);
													int.TryParse(extractedValueArray[1], out processedFiles);
													int.TryParse(extractedValueArray[2], out processedFolders);
													double.TryParse(extractedValueArray[3], out parsedDocumentSize);
												}
											}

											// This skip reports progress and advances startingRow
											// itself, because continue bypasses the shared
											// progress step at the bottom of the loop.
											if (!valueParsedSuccessfully)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CalculationSkippedPrefix() + row + ImportMessages.CalculationSkippedSuffix());
												ReportProgress(ImportMessages.CalculationStageCaption(), startingRow, UIUpdateState.Calculation);
												startingRow++;
												continue;
											}
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CalculationStatusFailed(), row, ex.Message);
										}
									}

									#endregion
								}

								// Once importing is no longer allowed, the whole pass returns
								// immediately, leaving every remaining row uncounted.
								if (!CanImportFiles)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CancelledWithoutResult(), row);
									return;
								}

								sourceDocumentPath = dataRow[ImportMessages.SourcePathColumn()].ToString();
								// The destination is trimmed and every trailing slash is removed
								// before GetRelativePath sees it, so " /Docs/A// " arrives as
								// "/Docs/A".
								destinationDocumentPath = GetRelativePath(dataRow[ImportMessages.DestinationPathColumn()].ToString().Trim().TrimEnd('/'));

								if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
								{
									// For these suffixes the source path is cut short of the last
									// occurrence of a marker, dropping the marker and the
									// character before it. If the marker is absent, LastIndexOf
									// returns -1, Substring gets a negative length and throws, and
									// the row ends in the per-row catch.
									if (sourceDocumentPath.EndsWith(ImportMessages.TextFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.DirectorySearchPattern()) - 1);
									}
									else if (sourceDocumentPath.EndsWith(ImportMessages.ScriptFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.FileSearchPattern()) - 1);
									}
									else if (sourceDocumentPath.EndsWith(ImportMessages.DataFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.PathTrimMarker()) - 1);
									}
								}

								// An entry with an empty source or destination adds no record and
								// no totals, but it still reports progress and consumes a row
								// number.
								if (!string.IsNullOrEmpty(sourceDocumentPath) && !string.IsNullOrEmpty(destinationDocumentPath))
								{
									if (ImportMessages.FileSystemModuleName() == Method || ImportMessages.FileShareModuleName() == Method)
									{
										// A DBNull folder flag becomes the empty-value indicator
										// text and counts as false. Otherwise the raw text is
										// kept, and the flag is true only when it equals TrueText,
										// ignoring case.
										extractedValue = DBNull.Value.Equals(dataRow[ImportMessages.FolderFlagColumn()]) ? ImportMessages.EmptyValueIndicator() : dataRow[ImportMessages.FolderFlagColumn()].ToString();
										valueAssigned = DBNull.Value.Equals(dataRow[ImportMessages.FolderFlagColumn()]) ? false : string.Equals(dataRow[ImportMessages.FolderFlagColumn()].ToString(), ImportMessages.TrueText(), StringComparison.InvariantCultureIgnoreCase);

										// The traversal text from the row, or "" when DBNull, is
										// kept for the record and converted by
										// ParseTraversalOption into this row's traversal choice.
										defaultFolderPath = DBNull.Value.Equals(dataRow[ImportMessages.TraversalOptionColumn()]) ? "" : dataRow[ImportMessages.TraversalOptionColumn()].ToString();
										folderTraversalOption = ParseTraversalOption(defaultFolderPath);
									}
									else if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
									{
										// These metadata columns are optional. Columns.IndexOf
										// returns -1 when a column is missing, and the value then
										// stays empty instead of throwing on the indexer.
										if (dataRow.Table.Columns.IndexOf(ImportMessages.CreatedByColumn()) != -1)
										{
											documentCreateBy = DBNull.Value.Equals(dataRow[ImportMessages.CreatedByColumn()]) ? "" : dataRow[ImportMessages.CreatedByColumn()].ToString();
										}
										if (dataRow.Table.Columns.IndexOf(ImportMessages.ModifiedByColumn()) != -1)
										{
											documentModifiedBy = DBNull.Value.Equals(dataRow[ImportMessages.ModifiedByColumn()]) ? "" : dataRow[ImportMessages.ModifiedByColumn()].ToString();
										}
										if (dataRow.Table.Columns.IndexOf(ImportMessages.PropertyMetadataColumn()) != -1)
										{
											documentLibraryPath = DBNull.Value.Equals(dataRow[ImportMessages.PropertyMetadataColumn()]) ? "" : dataRow[ImportMessages.PropertyMetadataColumn()].ToString();
										}
									}

									// A plain file counts as one file with its own size in
									// kilobytes. A directory is counted according to the traversal
									// choice. A path that is neither leaves all counts at zero,
									// yet a record is still written.
									if (File.Exists(sourceDocumentPath))
									{
										filesCount += 1;
										documentSize = BytesToKilobytes(new FileInfo(sourceDocumentPath).Length);
									}
									else if (Directory.Exists(sourceDocumentPath))
									{
										// This adds the root folder itself. The counts below
										// assign filesCount but add to foldersCount, so this extra
										// 1 survives. For example, with the root included and 4
										// subfolders under FoldersOnly, the result is 5 folders, 0
										// files and size 0.
										if (valueAssigned)
										{
											foldersCount += 1;
										}

										if (folderTraversalOption == FolderTraversalOption.AllFilesAndFolders)
										{
											foldersCount += Directory.GetDirectories(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
											filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
											// The size is the sum of FileInfo.Length in bytes over
											// all nested files, converted once at the end. The
											// file count and the size use different search
											// patterns from ImportMessages.
											documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.AllDirectories).Sum((file) => file.Length));
										}
										else if (folderTraversalOption == FolderTraversalOption.FilesOnly)
										{
											filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
											documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.AllDirectories).Sum((file) => file.Length));
										}
										else if (folderTraversalOption == FolderTraversalOption.FoldersOnly)
										{
											foldersCount += Directory.GetDirectories(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
										}
										else if (folderTraversalOption == FolderTraversalOption.TopLevelFilesOnly)
										{
											// TopLevelFilesOnly counts and sizes only files
											// directly inside the folder. The None option matches
											// no branch here, so only the optional root folder is
											// counted.
											filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.TopDirectoryOnly).Length;
											documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.TopDirectoryOnly).Sum((file) => file.Length));
										}
									}

									// Discovery subtracts what was already processed. For example,
									// 120 files found minus 100 processed leaves 20. If the source
									// has shrunk, the result can be negative.
									if (Discovery)
									{
										filesCount -= processedFiles;
										foldersCount -= processedFolders;
										documentSize -= parsedDocumentSize;
									}

									// The record is keyed by startingRow and stores both the
									// discovery-adjusted amounts and the raw flag and traversal
									// text.
									amountReport.AddRecord(startingRow, sourceDocumentPath, destinationDocumentPath, filesCount, foldersCount, extractedValue, defaultFolderPath, documentSize, documentModifiedBy, documentCreateBy, documentLibraryPath);

									totalFiles += filesCount;
									totalFolders += foldersCount;
									totalSize += documentSize;

									// Per-destination totals are kept alongside the overall
									// totals. Rows that share a destination are merged into one
									// Metrics entry.
									AccumulateItemTotals(destinationDocumentPath, filesCount, foldersCount, documentSize);
								}
							}
							catch (Exception ex)
							{
								// A failure anywhere in the row is logged under startingRow and
								// the loop moves on. The progress step below still runs, so
								// numbering stays consecutive.
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.EntryFailedMessage(), startingRow, ex.Message);
							}

							ReportProgress(ImportMessages.CalculationStageCaption(), startingRow, UIUpdateState.Calculation);
							startingRow++;

						}

						// The workbook is closed only after the full row loop completes.
						if (workbookManager != null)
						{
							workbookManager.Close();
						}
						#endregion
					}
					else
					{
						// filesystemRow is the 1-based position in the enumeration and matches
						// StrategyRows keys. startingRow counts only entries that are kept. For
						// example, with keys {1, 3}, entry 2 is dropped: filesystemRow moves on to
						// 3 while startingRow stays at 2, so the records are numbered 1 and 2.
						int filesystemRow = 1;
						dirEntries = FormatSource.EnumerateEntries(FormatSource.SourcePath);

						foreach (string file in dirEntries)
						{
							string sourceDocumentPath = string.Empty;
							string destinationDocumentPath = string.Empty;
							string documentCreateBy = string.Empty;
							string documentModifiedBy = string.Empty;
							string documentLibraryPath = string.Empty;
							double filesCount = 0;
							double foldersCount = 0;
							double documentSize = 0;
							bool valueParsedSuccessfully = false;
							int processedFiles = 0;
							int processedFolders = 0;
							double parsedDocumentSize = 0;
							DataRow dataRow = null;
							try
							{
								if (ImportMessages.StrategyModuleName() == Method)
								{
									// In Strategy mode, only enumeration positions present in
									// StrategyRows are turned into rows. Others are dropped
									// without a progress report or a record number.
									if (FormatSource.StrategyRows.ContainsKey(filesystemRow))
									{
										dataRow = CreateDataRow(file, nonIncludableExtensions);
									}
									else
									{
										filesystemRow++;
										continue;
									}
								}
								else
								{
									dataRow = CreateDataRow(file, nonIncludableExtensions);
								}

								if (Discovery)
								{

									#region Discovery

									if (ImportMessages.FileShareModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
									{
										try
										{
											if (ImportMessages.FileShareModuleName() == Method)
											{
												valueParsedSuccessfully = string.IsNullOrEmpty(dataRow[ImportMessages.CalculationStatusColumn()].ToString()) || bool.Parse(dataRow[ImportMessages.CalculationStatusColumn()].ToString());
												processedFiles = int.Parse(dataRow[ImportMessages.ProcessedFilesColumn()].ToString());
												processedFolders = int.Parse(dataRow[ImportMessages.ProcessedFoldersColumn()].ToString());
												parsedDocumentSize = double.Parse(dataRow[ImportMessages.ProcessedSizeColumn()].ToString());
											}
											else if (ImportMessages.StrategyModuleName() == Method)
											{
												// Unlike the workbook branch, the strategy values
												// here are found by key, not by enumeration
												// position.
												string[] extractedValueArray = FormatSource.StrategyRows[filesystemRow];
												if (extractedValueArray != null && extractedValueArray.Count() == 4)
												{
													bool.TryParse(extractedValueArray[0], out valueParsedSuccessfully);
													int.TryParse(extractedValueArray[1], out processedFiles);
													int.TryParse(extractedValueArray[2], out processedFolders);
													double.TryParse(extractedValueArray[3], out parsedDocumentSize);
												}
											}

											if (!valueParsedSuccessfully)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CalculationSkippedPrefix() + startingRow + ImportMessages.CalculationSkippedSuffix());
												ReportProgress(ImportMessages.CalculationStageCaption(), startingRow, UIUpdateState.Calculation);
												startingRow++;
												filesystemRow++;
												continue;
											}
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CalculationStatusFailed(), filesystemRow, ex.Message);
										}
									}

									#endregion
								}

								if (!CanImportFiles)
								{
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CancelledWithoutResult(), startingRow);
									return;
								}

								sourceDocumentPath = dataRow[ImportMessages.SourcePathColumn()].ToString();
								destinationDocumentPath = GetRelativePath(dataRow[ImportMessages.DestinationPathColumn()].ToString().Trim().TrimEnd('/'));

								if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
								{
									if (sourceDocumentPath.EndsWith(ImportMessages.TextFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.DirectorySearchPattern()) - 1);
									}
									else if (sourceDocumentPath.EndsWith(ImportMessages.ScriptFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.FileSearchPattern()) - 1);
									}
									else if (sourceDocumentPath.EndsWith(ImportMessages.DataFileSuffix()))
									{
										sourceDocumentPath = sourceDocumentPath.Substring(0, sourceDocumentPath.LastIndexOf(ImportMessages.PathTrimMarker()) - 1);
									}
								}

								if (!string.IsNullOrEmpty(sourceDocumentPath) && !string.IsNullOrEmpty(destinationDocumentPath))
								{
									// Metadata reading and counting have separate try blocks in
									// this branch. A failure in either is logged, and the entry is
									// still recorded with whatever values were set before the
									// failure.
									try
									{
										if (ImportMessages.FileSystemModuleName() == Method || ImportMessages.FileShareModuleName() == Method)
										{
											extractedValue = DBNull.Value.Equals(dataRow[ImportMessages.FolderFlagColumn()]) ? ImportMessages.EmptyValueIndicator() : dataRow[ImportMessages.FolderFlagColumn()].ToString();
											valueAssigned = DBNull.Value.Equals(dataRow[ImportMessages.FolderFlagColumn()]) ? false : string.Equals(dataRow[ImportMessages.FolderFlagColumn()].ToString(), ImportMessages.TrueText(), StringComparison.InvariantCultureIgnoreCase);

											defaultFolderPath = DBNull.Value.Equals(dataRow[ImportMessages.TraversalOptionColumn()]) ? "" : dataRow[ImportMessages.TraversalOptionColumn()].ToString();
											folderTraversalOption = ParseTraversalOption(defaultFolderPath);
										}
										else if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
										{
											if (dataRow.Table.Columns.IndexOf(ImportMessages.CreatedByColumn()) != -1)
											{
												documentCreateBy = DBNull.Value.Equals(dataRow[ImportMessages.CreatedByColumn()]) ? "" : dataRow[ImportMessages.CreatedByColumn()].ToString();
											}
											if (dataRow.Table.Columns.IndexOf(ImportMessages.ModifiedByColumn()) != -1)
											{
												documentModifiedBy = DBNull.Value.Equals(dataRow[ImportMessages.ModifiedByColumn()]) ? "" : dataRow[ImportMessages.ModifiedByColumn()].ToString();
											}
											if (dataRow.Table.Columns.IndexOf(ImportMessages.PropertyMetadataColumn()) != -1)
											{
												documentLibraryPath = DBNull.Value.Equals(dataRow[ImportMessages.PropertyMetadataColumn()]) ? "" : dataRow[ImportMessages.PropertyMetadataColumn()].ToString();
											}
										}
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.MetadataReadFailedMessage(), startingRow, ex.Message);
									}

									try
									{
										if (File.Exists(sourceDocumentPath))
										{
											filesCount += 1;
											documentSize = BytesToKilobytes(new FileInfo(sourceDocumentPath).Length);
										}
										else if (Directory.Exists(sourceDocumentPath))
										{
											if (valueAssigned)
											{
												foldersCount += 1;
											}
											if (folderTraversalOption == FolderTraversalOption.AllFilesAndFolders)
											{
												foldersCount += Directory.GetDirectories(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
												filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
												documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.AllDirectories).Sum((fileInfo) => fileInfo.Length));
											}
											else if (folderTraversalOption == FolderTraversalOption.FilesOnly)
											{
												filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
												documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.AllDirectories).Sum((fileInfo) => fileInfo.Length));
											}
											else if (folderTraversalOption == FolderTraversalOption.FoldersOnly)
											{
												foldersCount += Directory.GetDirectories(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.AllDirectories).Length;
											}
											else if (folderTraversalOption == FolderTraversalOption.TopLevelFilesOnly)
											{
												filesCount = Directory.GetFiles(sourceDocumentPath, ImportMessages.DirectorySearchPattern(), SearchOption.TopDirectoryOnly).Length;
												documentSize = BytesToKilobytes(new DirectoryInfo(sourceDocumentPath).EnumerateFiles(ImportMessages.FileSearchPattern(), SearchOption.TopDirectoryOnly).Sum((fileInfo) => fileInfo.Length));
											}
										}
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.CountFailedMessage(), startingRow, ex.Message);
									}

									if (Discovery)
									{
										filesCount -= processedFiles;
										foldersCount -= processedFolders;
										documentSize -= parsedDocumentSize;
									}

									amountReport.AddRecord(startingRow, sourceDocumentPath, destinationDocumentPath, filesCount, foldersCount, extractedValue, defaultFolderPath, documentSize, documentModifiedBy, documentCreateBy, documentLibraryPath);

									totalFiles += filesCount;
									totalFolders += foldersCount;
									totalSize += documentSize;

									AccumulateItemTotals(destinationDocumentPath, filesCount, foldersCount, documentSize);
								}
							}
							catch (Exception ex)
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ImportMessages.EntryFailedMessage(), startingRow, ex.Message);
							}
							finally
							{
								// The row reference is cleared after every entry, including those
								// that failed or were skipped by continue.
								dataRow = null;
							}

							ReportProgress(ImportMessages.CalculationStageCaption(), startingRow, UIUpdateState.Calculation);
							startingRow++;
							// Both counters advance together for entries that reach this point;
							// only the Strategy filter and the discovery skip advance them
							// elsewhere.
							filesystemRow++;
						}
					}
				}
				catch (Exception ex)
				{
					// Anything escaping the per-entry handlers, such as a workbook that cannot be
					// opened or a listing that cannot be enumerated, ends the pass with a single
					// log line.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ProcessEntriesMethodName(), ex.Message);
				}
			}

/// <summary>
/// Merges one entry's amounts into metricsList, keyed by the destination label, which
/// LabelValueFilter.MatchesLabelValue compares. Height holds files, Width holds folders and Depth
/// holds size. For example, two rows for "/A" with 3 and 5 files give one Metrics entry with Height
/// 8. metricsList must already exist, since it is created in IsComplete.
/// </summary>
private void AccumulateItemTotals(string label, double filesCount, double foldersCount, double documentSize)
		{
			Metrics newMetrics = null;
			IEnumerable<Metrics> matchingMetrics;
			Metrics existingMetrics;
			LabelValueFilter filter = new LabelValueFilter();
			filter.Label = label;

			matchingMetrics = metricsList.Cast<Metrics>().Where(filter.MatchesLabelValue);
			if (matchingMetrics.Count() == 0)
			{
				newMetrics = new Metrics();
				newMetrics.Caption = filter.Label;
				newMetrics.Height = filesCount;
				newMetrics.Width = foldersCount;
				newMetrics.Depth = documentSize;
				metricsList.Add(newMetrics);
				return;
			}

			// When several entries match, only the first receives the new amounts.
			existingMetrics = matchingMetrics.First();
			existingMetrics.Height += filesCount;
			existingMetrics.Width += foldersCount;
			existingMetrics.Depth += documentSize;
		}

/// <summary>
/// Passes the connection settings to the base class and puts every text field into a known empty
/// state, with both limits set to 15 and both time texts set to the not-applicable value. It also
/// has side effects outside the object: it creates the statistics instance and registers this
/// exporter with TaskRegistry. sessionLabel is cleared first and then overwritten with the
/// argument.
/// </summary>
public DocumentExporter(string address, string header, string method, int timeout, ICredentials credentials, bool preview, bool discovery, string sessionLabelValue)
			: base(address, header, method, timeout, credentials)
		{
			isActive = true;
			primaryLimit = 15;
			secondaryLimit = 15;
			firstText = string.Empty;
			secondText = string.Empty;
			excludedExtension = string.Empty;
			thirdText = string.Empty;
			fourthText = string.Empty;
			fifthText = string.Empty;
			sixthText = string.Empty;
			DateFormat = string.Empty;
			TimeFormat = string.Empty;
			batchFilePath = string.Empty;
			metadataFilePath = string.Empty;
			seventhText = string.Empty;
			statusFilePath = string.Empty;
			statusFolderPath = string.Empty;
			sessionLabel = string.Empty;
			eighthText = string.Empty;
			startTimeText = ImportMessages.NotApplicableText();
			endTimeText = ImportMessages.NotApplicableText();
			TrimCharacters = new char[] { '"' };
			KnownFieldNames = new string[] { ImportMessages.KnownField1(), ImportMessages.KnownField2(), ImportMessages.KnownField3(), ImportMessages.KnownField4(), ImportMessages.KnownField5() };
			moveResult = MoveProcessResult.NotSpecified;
			currentSourceText = string.Empty;
			currentDestinationText = string.Empty;
			currentItemText = string.Empty;
			currentFolderText = string.Empty;
			currentFileText = string.Empty;
			currentLibraryText = string.Empty;
			currentSiteText = string.Empty;
			currentOwnerText = string.Empty;
			currentStatusText = string.Empty;
			currentMessageText = string.Empty;
			currentCreatedText = string.Empty;
			currentModifiedText = string.Empty;
			currentSizeText = string.Empty;
			logHeader = string.Empty;
			reportFolder = string.Empty;
			startTime = DateTime.Now;
			ExportCanceller = new ImportSettings();
			canProceed = true;
			isPreview = preview;
			Discovery = discovery;
			sessionLabel = sessionLabelValue;
			sessionRecorder = new SessionRecorder();
			ProductStatisticsManager.CreateInstance();
			TaskRegistry.Register(this);
		}

/// <summary>
/// The activity schema is created before the current user is resolved.
/// </summary>
internal override void Initialize()
		{
			CreateActivitySchema();
			ResolveCurrentUser();
		}

/// <summary>
/// Writes the log header, and the readiness check always reports true.
/// </summary>
internal override bool IsReady()
		{
			WriteLogHeader(logHeader);
			return true;
		}

/// <summary>
/// Prepares a run. It returns false only when creating the collections, opening the source or
/// initializing the reports fails. Metadata and status-file problems are logged and the method
/// carries on. Each call replaces every collection, discarding the previous run's data.
/// </summary>
internal override bool IsComplete()
		{
			try
			{
				metadataColumns = new List<DataColumn>();
				amountReport = new AmountXmlBuilder();
				pageReport = new PageXmlWriter();
				activityReport = new XmlReport();
				OutputTable = new DataTable();
				resultLog = new ResultLog();
				processedItems = new List<string>();
				fieldMap = new Dictionary<string, string>();
				metricsList = new List<Metrics>();
				mappingSets = new Dictionary<string, MappingSet>();
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.IsCompleteMethodName(), ImportMessages.CreateCollectionsFailed(), ex.Message);
				return false;
			}

			try
			{
				string method = Method;
				// Method selects where the source path comes from. Strategy also starts a fresh
				// strategyEntries map. An unrecognized method leaves SourcePath unchanged before
				// Open is called.
				if (method == ImportMessages.FileSystemModuleName())
				{
					FormatSource.SourcePath = FormatSource.GetFileSystemSource();
				}
				else if (method == ImportMessages.FileShareModuleName())
				{
					FormatSource.SourcePath = FormatSource.GetFileShareSource();
				}
				else if (method == ImportMessages.StrategyModuleName())
				{
					strategyEntries = new Dictionary<int, string>();
					FormatSource.SourcePath = FormatSource.AnalysisSettings.Path;
					FormatSource.SheetName = FormatSource.AnalysisSettings.Sheet;
				}
				else if (method == ImportMessages.AnalysisModuleName())
				{
					FormatSource.SourcePath = FormatSource.AnalysisSettings.Path;
					FormatSource.SheetName = FormatSource.AnalysisSettings.Sheet;
				}
				else if (method == ImportMessages.MetadataModuleName())
				{
					FormatSource.SourcePath = FormatSource.MetadataSettings.Path;
					FormatSource.SheetName = FormatSource.MetadataSettings.Sheet;
				}

				FormatSource.Open();
				// totalRows bounds the workbook loop and sets the progress step. For a directory
				// listing it comes from CountEntries, and the column index map is recreated.
				if (FormatSource.IsDirectoryListing)
				{
					columnIndexes = new Dictionary<string, int>();
					totalRows = FormatSource.CountEntries();
				}
				else
				{
					totalRows = FormatSource.RowCount;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.IsCompleteMethodName(), ImportMessages.ReadSourceFailed(), ex.Message);
				return false;
			}

			try
			{
				if (!string.IsNullOrEmpty(FormatSource.MetadataSettings.Path))
				{
					if (ImportMessages.AnalysisModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
					{
						// The analysis and metadata sources count as one source only when both
						// path and sheet are equal, compared case-sensitively. Other methods keep
						// whatever value sameMetadataSource already held.
						sameMetadataSource = string.Equals(FormatSource.AnalysisSettings.Path, FormatSource.MetadataSettings.Path) && string.Equals(FormatSource.AnalysisSettings.Sheet, FormatSource.MetadataSettings.Sheet);
					}

					if (!sameMetadataSource)
					{
						FormatSource.LoadMetadata();
						FormatSource.ReadMetadataFile((int)FormatSource.MetadataFormat);
						// Copy gives this exporter its own table, structure and rows included, so
						// later changes to FormatSource's tables do not reach metadataTable.
						metadataTable = FormatSource.MetadataTable.Copy();
					}
					else
					{
						metadataTable = FormatSource.SourceTable.Copy();
					}

					if (metadataTable != null)
					{
						metadataColumns.AddRange(metadataTable.Columns.Cast<DataColumn>());
					}

					UpdateTaskActivity(TaskActivityType.DoesBatchFileExist, batchFilePath);
					UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, metadataFilePath);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.IsCompleteMethodName(), ImportMessages.ReadMetadataFailed(), ex.Message);
			}

			try
			{
				SaveActivityXml();
				BuildSummaryTable();
				BuildCustomPropertyTable();

				if (ImportMessages.FileSystemModuleName() == Method || ImportMessages.AnalysisModuleName() == Method || ImportMessages.FileShareModuleName() == Method || ImportMessages.StrategyModuleName() == Method)
				{
					// The status folder is the application data folder plus Address, built by
					// string concatenation. It is created if missing, then the status file is
					// initialized and, when present, imported.
					statusFolderPath = AppPaths.GetDataFolder() + ImportMessages.FolderSeparator() + Address;
					statusFilePath = statusFolderPath + ImportMessages.StatusFileName();

					if (!Directory.Exists(statusFolderPath))
					{
						Directory.CreateDirectory(statusFolderPath);
					}

					InitializeStatusFile();

					if (File.Exists(statusFilePath))
					{
						ImportDataFile(statusFilePath);
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.IsCompleteMethodName(), ImportMessages.PrepareReportsFailed(), ex.Message);
			}

			// Percent of progress per entry. For example, 200 rows give 0.5 per entry.
			progressStep = 1d / totalRows * 100d;
			ProgressMaximum = 1d;
			ProgressValue = 0d;

			try
			{
				activityReport.InitElements();
				pageReport.InitDocument();
				amountReport.InitDocument();
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.IsCompleteMethodName(), ImportMessages.InitReportsFailed(), ex.Message);
				return false;
			}

			return true;
		}

/// <summary>
/// The flag is accepted and ignored; this override has no effect.
/// </summary>
internal override void ApplyFlag(bool flag)
		{
		}

/// <summary>
/// Finishes a run: saves the three reports, releases log and context resources, and then chooses
/// exportResult. The output paths are plain concatenations, so any separator has to come from the
/// prefix or from the file-name text.
/// </summary>
internal override void Execute()
		{
			try
			{
				activityReport.FilePath = Header + ImportMessages.ActivityReportFileName();
				pageReport.FilePath = Header + ImportMessages.PageReportFileName();
				amountReport.OutputPath = reportFolder + ImportMessages.AmountReportFileName();

				// Fill-in fields are updated on every mapping set before the page report receives
				// them, so the saved page report reflects the updated sets.
				foreach (MappingSet mappingSet in mappingSets.Values)
				{
					UpdateListFillInFields(mappingSet, Credentials);
				}

				foreach (KeyValuePair<string, MappingSet> entry in mappingSets)
				{
					pageReport.AddReport(entry.Value);
				}

				// The failure total written to the header is the sum of failed items and failed
				// folders.
				activityReport.SetHeaderAttributes(taskSucceeded, failedItemCount + failedFolderCount, batchFilePath, metadataFilePath, reportEnabled, startTimeText, endTimeText, moveResult.ToString());
				activityReport.Save();
				pageReport.Save();
				amountReport.Save();

				// Statistics, activity persistence and the log writer are closed before the status
				// report is written and the streams are disposed.
				ProductStatisticsManager.Save();
				CloseTaskActivityPersistance();
				CloseLogWriter();

				if (ResultTable != null)
				{
					WriteReportFile(statusFolderPath, statusFilePath);
				}

				if (logStream != null)
				{
					logStream.Dispose();
					logStream = null;
				}

				if (importContext != null)
				{
					importContext.Dispose();
					importContext = null;
				}

				// The first matching case wins: cannot continue, then soft cancel, then the
				// evaluation limit, then any failure or skip. Warnings give CompletedWithWarnings
				// only when exportResult was already Complete. For example, no failures and 2
				// warnings with an earlier Complete value gives CompletedWithWarnings, while any
				// other earlier value gives Complete.
				if (!CanContinue)
				{
					exportResult = ExportResult.CouldntContinue;
				}
				else if (IsTaskSoftCancelSignaled)
				{
					exportResult = ExportResult.InCompleteByCancellation;
				}
				else if (!EvalRestrictor.CanAllowFileImport)
				{
					exportResult = ExportResult.InCompleteByEvalLimit;
				}
				else if (failedItemCount > 0 || failedFolderCount > 0 || skippedCount > 0)
				{
					exportResult = ExportResult.Incomplete;
				}
				else if (exportResult == ExportResult.Complete && warningCount > 0)
				{
					exportResult = ExportResult.CompletedWithWarnings;
				}
				else
				{
					exportResult = ExportResult.Complete;
				}
			}
			catch (Exception ex)
			{
				// If an exception occurs before the result is chosen, exportResult keeps its
				// earlier value.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ProductName(), ImportMessages.ExecuteMethodName(), ex.Message);
			}
		}
}
}
