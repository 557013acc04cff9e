/*
 * Holds the file and directory filters and the nested helper types that ImportTask uses while
 * importing with SharePoint list data. The static filters reject anything that has the System
 * attribute or no parent directory, and the length helpers return FileInfo.Length.
 * FolderUploadRequest and FolderDownloadRequest receive server results one at a time through
 * OnCollect. On the first result of a block they reset the task's progress totals, then load each
 * item and pass it to ImportTask.ImportFolderItems, recording any failure in the task's status
 * fields. ListVersioningState captures three list versioning flags so two lists can be compared,
 * and the small matcher classes each compare one stored value with a candidate.
 */
#pragma warning disable 1591

namespace DocumentImport
{
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.Data.SqlClient;
	using System.IO;
	using System.Linq;
	using System.Linq.Expressions;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	using System.Text.RegularExpressions;
	using System.Security.Cryptography;
	using System.Windows.Forms;
	using System.Xml.XPath;
	
	using Pelvera.Dockit.Importing;
	using Pelvera.Dockit.Importing.ProcessManagement;
	using Pelvera.Windows.Application;
	using Pelvera.Windows.Application.Logging;
	using Pelvera.SharePoint.Remoting;
	using Pelvera.SharePoint.Remoting.RequestManagement;
	
	using Microsoft.SharePoint.Client;
	using Microsoft.Win32;
	using Pelvera.DocKIT;
	using Resources;
	
	public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
	{
		/// <summary>
		/// A file with the System attribute is rejected; otherwise it is accepted only when
		/// FileInfo.Directory is non-null.
		/// </summary>
		private static bool IsImportableFile(FileInfo file)
		{
			// The bitwise AND isolates the System flag, so a Hidden|System file yields System and
			// is skipped, while a file marked only Hidden yields 0 and goes on to the directory
			// test.
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;                  
		}
		
		/// <summary>
		/// Size in bytes from FileInfo.Length, which throws FileNotFoundException if the file does
		/// not exist.
		/// </summary>
		private static long GetFileLength(FileInfo file)
		{
			return file.Length;
		}
		
		/// <summary>
		/// Returns the DataColumn it is given, so callers get the same instance back.
		/// </summary>
		private static DataColumn GetMetadataColumn(
			DataColumn metadataColumn)
		{
			return metadataColumn;
		}
		
		/// <summary>
		/// Applies the same rule as IsImportableFile: System files are excluded, and a null
		/// Directory fails.
		/// </summary>
		private static bool IsImportableListFile(
			FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;                  
		}
		
		/// <summary>
		/// Directories follow the same System rule, but the second test uses Parent, which is null
		/// for a root such as C:\, so a drive root is never importable.
		/// </summary>
		private static bool IsImportableDirectory(
			DirectoryInfo directory)
		{
			if ((directory.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return directory.Parent != null;
		}
		
		/// <summary>
		/// Applies the same System-attribute and Directory test to library files.
		/// </summary>
		private static bool IsImportableLibraryFile(FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;                  
		}
		
		private static long GetLibraryFileLength(FileInfo file)
		{
			return file.Length;
		}
		
		/// <summary>
		/// Applies the same System-attribute and Directory test to folder files.
		/// </summary>
		private static bool IsImportableFolderFile(
			FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;                  
		}
		
		/// <summary>
		/// Applies the same System-attribute and Directory test to source files.
		/// </summary>
		private static bool IsImportableSourceFile(
			FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;
		}
		
		private static long GetSourceFileLength(FileInfo file)
		{
			return file.Length;
		}
		
		/// <summary>
		/// Applies the same rule as IsImportableDirectory, so a root directory with a null Parent
		/// is rejected.
		/// </summary>
		private static bool IsImportableSourceDirectory(
			DirectoryInfo directory)
		{
			if ((directory.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return directory.Parent != null;
		}
		
		/// <summary>
		/// Applies the same System-attribute and Directory test to metadata files.
		/// </summary>
		private static bool IsImportableMetadataFile(
			FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;                  
		}
		
		/// <summary>
		/// Applies the same System-attribute and Directory test to target files.
		/// </summary>
		private static bool IsImportableTargetFile(
			FileInfo file)
		{
			if ((file.Attributes & FileAttributes.System) == FileAttributes.System)
				return false;
				
			return file.Directory != null;
		}
		
		private static long GetTargetFileLength(FileInfo file)
		{
			return file.Length;
		}
		
		#region **************Nested Types 
		
		internal partial class ResolvedLookupCache
		{
			/// <summary>
			/// Pairs a directory string with the lookup outcome reached for it; both are stored as
			/// given, without checks.
			/// </summary>
			internal ResolvedLookupCache(
				string fileDirectory, ImportSessionState.LookupOutcome outcome
				)
			{
				this.fileDirectory = fileDirectory;
				this.outcome = outcome;
			}
		}
		
		private partial class FolderUploadRequest : TaskModels.NXEyb, TaskModels.uA5kPZ, TaskModels.dgJFgZ, TaskModels.IResultCollector, TaskModels.IRequestCallback
		{
			/// <summary>
			/// Reads everything the collect callbacks need before the request runs: the relative
			/// url, web url and list id come from info once, and blockStartIndex records the task's
			/// CompletedSize at construction. absoluteIndex is a double here and is truncated to
			/// int when it is passed to ImportFolderItems.
			/// </summary>
			internal FolderUploadRequest(
				ImportTask task,
				RemoteSiteModel.DocumentSource info,
				double absoluteIndex,
				Dictionary<string, object> builtInColumnValues,
				FolderOption option)
			{
				this.task = task;
				this.info = info;
				this.option = option;
				this.relativeUrl = info.GetRelativeUrl();
				this.webUrl = info.GetWeb().GetObjectUrl();
				this._listGuid = info.GetList().GetObjectId();
				this.index = absoluteIndex;
				this.blockStartIndex = this.task.CompletedSize;
				
				// Both web and resultStream come from the task's ResultStream at construction, so
				// the request stays tied to that stream.
				this.web = this.task.ResultStream.GetWeb();
				this.resultStream = this.task.ResultStream;
				this.builtInColumnValues = builtInColumnValues;
				
				this.viewQuery = new RemoteSiteModel.ItemRequestQuery();
				// The query text depends on the server family: SPVO365 gets Messages.ber() and
				// every other family gets Messages.bew(). FolderDownloadRequest uses the same
				// SPVO365 text but Messages.bes() otherwise.
				if (this.web.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPVO365)
				{
					this.viewQuery.SetQueryText(Messages.ber());
				}
				else
				{
					this.viewQuery.SetQueryText(Messages.bew());
				}
			}
		
			~FolderUploadRequest()
			{
				this.web = null;
				this.resultStream = null;
				this.viewQuery = null;
			}
		
			/// <summary>
			/// False here means items are collected as well as folders, unlike
			/// FolderDownloadRequest.
			/// </summary>
			public bool CollectFolderOnly
			{
				get { return false; }
			}
		
			/// <summary>
			/// Resets the block counter so that the next OnCollect resets the task's progress
			/// figures.
			/// </summary>
			public void OnPrepareCollect()
			{
				this.blockCollectedCount = 0;
			}
		
			public string RelativeUrl
			{
				get { return relativeUrl; }
			}
		
			/// <summary>
			/// Always Guid.Empty, so ViewQuery is the only selection offered.
			/// </summary>
			public System.Guid ViewGuid
			{
				get { return System.Guid.Empty; }
			}
		
			public RemoteSiteModel.ItemRequestQuery ViewQuery
			{
				get { return viewQuery; }
			}
		
			public System.Guid ListGuid
			{
				get { return _listGuid; }
			}
		
			public string Url
			{
				get { return webUrl; }
			}
			
			/// <summary>
			/// Handles one server result. The cast to ListItemResult sits outside the try, so an
			/// InvalidCastException from it is not caught here. Folder results are skipped. For
			/// other results, r0cFN loads the item by path and list id, and an existing item is
			/// passed to ImportFolderItems with an empty string and the stored option.
			/// </summary>
			public void OnCollect(TaskModels.__nac89c6f4c3baaaebcfa10cd7 serverResult)
			{
				var list = (TaskModels.ListItemResult)serverResult;
				bool recoverCounter = true;
				RemoteSiteModel.FileItem item = null;
				try
				{
					recoverCounter = true;
					
					// Only the first result of a block enters this branch. CompletedSize goes to 0
					// and TotalSize takes the server's count. CompletedSize is then set to the
					// counter's pre-increment value 0, and the counter becomes 1, so later results
					// skip this branch.
					if(blockCollectedCount == 0)
					{
						task.CompletedSize = 0;
						task.TotalSize = serverResult.__nf39aa3e85a3b7f8f08a00fcd();
						task.CompletedSize = blockCollectedCount++;
					}
					
					// When importing is no longer allowed, the result is dropped here without
					// sending a cancel request.
					if(!task.CanImportFiles)
						return;
					
					try
					{
						if (!list.IsFolderResult())
						{
							item = this.resultStream.r0cFN(list.GetResultPath(), list.GetResultListId());
						
							if (item.ObjectExists())
							{
								task.ImportFolderItems(item, (int)this.index, this.builtInColumnValues, "", option);
							}
                        }
					}
					catch (Exception ex)
					{
						// A failure clears recoverCounter so that the finally block writes the
						// summary. The task records status -11, a sheet name text, and the
						// exception message in FilterExpression, and the error is logged.
						recoverCounter = false;
						
						task.statusCode = -11;
						task.SheetName = Messages.bet();
						task.FilterExpression = ex.Message;
						
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.beu(), ex.Message);
					}
					finally
					{
						
						// item stays null when the result was a folder or the lookup threw, so
						// Dispose runs only for a loaded item; setting it to null afterwards
						// prevents a second Dispose.
						if(item != null)
						{
							item.Dispose();
							item = null;
						}
						
						// The summary is written only after an import failure, not after each
						// successful item.
						if (recoverCounter == false)
						{
							task.WriteSummary();
						}
					}
				}
				catch (Exception f)
				{
					// Logs anything thrown inside the outer try, including by WriteSummary in the
					// finally block, so those exceptions do not leave the callback.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bev(), f.Message);
				}
			}
			
			public int ItemCount
			{
				get { return K9P64Z; }
			}
		
			public void OnEndCollect(ListItemCollectState state)
			{
				
			}
		
			public RequestResultType CollectResultType
			{
				get { return RequestResultType.QuerySucceed; }
			}
		
			public void OnIgnore(TaskModels.__nac89c6f4c3baaaebcfa10cd7 result)
			{
			}
			
			public void OnNotify(NotificationEventType notificationEventType)
			{
				
			}
		}
				
		private partial class FolderDownloadRequest : TaskModels.NXEyb, TaskModels.uA5kPZ, TaskModels.dgJFgZ, TaskModels.IResultCollector, TaskModels.IRequestCallback
		{
			/// <summary>
			/// Sets up the same way as FolderUploadRequest, but the index is an int stored in
			/// subItemIndex.
			/// </summary>
			internal FolderDownloadRequest(
				ImportTask task,
				RemoteSiteModel.DocumentSource info,
				int index,
				Dictionary<string, object> builtInColumnValues,
				FolderOption option)
			{
				this.task = task;
				this.info = info;
				this.option = option;
				this.relativeUrl = info.GetRelativeUrl();
				this.webUrl = info.GetWeb().GetObjectUrl();
				this._listGuid = info.GetList().GetObjectId();
				this.subItemIndex = index;
				this.blockStartIndex = this.task.CompletedSize;
				
				this.web = this.task.ResultStream.GetWeb();
				this.resultStream = this.task.ResultStream;
				this.builtInColumnValues = builtInColumnValues;
				
				this.viewQuery = new RemoteSiteModel.ItemRequestQuery();
				if (this.web.GetObjectVersion().GetServerFamily() == SPVersionFamily.SPVO365)
				{
					this.viewQuery.SetQueryText(Messages.ber());
				}
				else
				{
					this.viewQuery.SetQueryText(Messages.bes());
				}
			}
		
			~FolderDownloadRequest()
			{
				this.info = null;
				this.web = null;
				this.resultStream = null;
				this.viewQuery = null;
				this.task = null;
			}
		
			/// <summary>
			/// True means only folders are requested, and OnCollect also ignores any result that is
			/// not a folder.
			/// </summary>
			public bool CollectFolderOnly
			{
				get { return true; }
			}
		
			public void OnPrepareCollect()
			{
				this.blockCollectedCount = 0;
			}
		
			public string RelativeUrl
			{
				get { return relativeUrl; }
			}
		
			public System.Guid ViewGuid
			{
				get { return System.Guid.Empty; }
			}
		
			public RemoteSiteModel.ItemRequestQuery ViewQuery
			{
				get { return viewQuery; }
			}
		
			public System.Guid ListGuid
			{
				get { return _listGuid; }
			}
		
			public string Url
			{
				get { return webUrl; }
			}
			
			public int ItemCount
			{
				get { return K9P64Z; }
			}
		
			/// <summary>
			/// Only folder results are handled; any other result returns without touching progress.
			/// Each folder is loaded with GetItemAtUrl, and an existing one is passed to
			/// ImportFolderItems.
			/// </summary>
			public void OnCollect(TaskModels.__nac89c6f4c3baaaebcfa10cd7 serverResult)
			{
				bool recoverCounter = true;
				var list = (TaskModels.ListItemResult)serverResult;

				if (list.IsFolderResult())
				{
					try
					{
						recoverCounter = true;
						
						RemoteSiteModel.DocumentSource item;
						// Progress is reset on the first result of a block, as in
						// FolderUploadRequest.OnCollect.
						if(blockCollectedCount == 0)
						{
							task.CompletedSize = 0;
							task.TotalSize = serverResult.__nf39aa3e85a3b7f8f08a00fcd();
							task.CompletedSize = blockCollectedCount++;
						}
					
						// When importing is no longer allowed, RequestType.Cancel is passed to
						// ZYKeJ on the web's RequestManager before returning.
						if(!task.CanImportFiles)
						{
							web.RequestManager.ZYKeJ(RequestType.Cancel);
							return;
						}
						
						item = null;
						try
						{
							if (list.IsFolderResult())
							{
								item = resultStream.GetItemAtUrl(list.GetResultPath(), list.GetResultListId());
					
								if (item.ObjectExists())
								{
									// A false return from ImportFolderItems advances CompletedSize
									// by one (for example, from 5 to 6) and reports Updating
									// progress against TemplatePath. A true return leaves the
									// counters as they are.
									if (!task.ImportFolderItems(item, (int)this.subItemIndex, this.builtInColumnValues, "", option))
									{
										task.CompletedSize = task.CompletedSize + 1;
										task.ReportProgress(task.TemplatePath, (int)this.subItemIndex, UIUpdateState.Updating);
									}
								}
							}
						}
						catch (Exception ex)
						{
							// Failures here use status -12 and their own message texts, which sets
							// them apart from the -11 path in FolderUploadRequest.
							recoverCounter = false;
							
							task.statusCode = -12;
							task.SheetName = Messages.bem();
							task.FilterExpression = ex.Message;
							
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.beo(), ex.Message);
						}
						finally
						{
							if(item != null)
							{
								item.Dispose();
								item = null;
							}
							
							if (recoverCounter == false)
							{
								task.WriteSummary();
							}
						}
					}
					catch (Exception f)
					{
						// Errors outside the import step are logged with a separate pair of
						// message texts.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.bep(), Messages.beq(), f.Message);					
					}
				}
			}
		
			public void OnEndCollect(ListItemCollectState state)
			{
				
			}
		
			public RequestResultType CollectResultType
			{
				get { return RequestResultType.QuerySucceed; }
			}
		
			public void OnIgnore(TaskModels.__nac89c6f4c3baaaebcfa10cd7 result)
			{
			}
			
			public void OnNotify(NotificationEventType notificationEventType)
			{
				
			}
		}
		
		private partial class ListVersioningState
		{
			public ListVersioningState()
			{
				copyIsEnable = false;
				majorIsEnable = false;
				contentAppreoveIsEnable = false;
			}
			/// <summary>
			/// Reads the three flags from a FieldSet. A null set leaves all three false. If a
			/// getter throws, the flags not yet read stay false and the error is logged instead of
			/// rethrown.
			/// </summary>
			public ListVersioningState(RemoteSiteModel.FieldSet iri)
			{
				try
				{
					if (iri != null)
					{
						copyIsEnable  =iri.rlHaW();  
						majorIsEnable = iri.__n1c5b1d8e326d96069b1abf1a();
						contentAppreoveIsEnable = iri.__ne8c9393ff2519c6b3e0ef511();
					}
				}
				catch (Exception f)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.bej(), Messages.bel(), f.Message);
				}
			}
			
			/// <summary>
			/// Copies EnableVersioning, EnableMinorVersions and EnableModeration in that order.
			/// CSOM throws on properties the client context has not loaded, and the catch logs that
			/// instead of failing.
			/// </summary>
			public ListVersioningState(Microsoft.SharePoint.Client.List iri)
			{
				try
				{
					if (iri != null)
					{
						copyIsEnable = iri.EnableVersioning;
						majorIsEnable = iri.EnableMinorVersions;
						contentAppreoveIsEnable = iri.EnableModeration;
					}
				}
				catch (Exception f)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.bej(), Messages.bek(), f.Message);
				}
			}
			
			/// <summary>
			/// Returns true only when all three settings agree between the two states.
			/// </summary>
			public bool MatchesVersioning(ImportTask.ListVersioningState bp)
			{
				// For example, states (true, false, true) and (true, true, true) differ in the
				// second flag, so the result is false.
				return this.copyIsEnable == bp.copyIsEnable && this.majorIsEnable == bp.majorIsEnable && this.contentAppreoveIsEnable == bp.contentAppreoveIsEnable;
			}
		}
		
		private sealed partial class ColumnPredicate
		{
			public ColumnPredicate()
			{
			}
			
			public bool MatchesName(RemoteSiteModel.NamedField field)
			{
				// Uses ordinal, case-sensitive string.Equals against the column's display name;
				// two nulls count as equal.
				return string.Equals(field.__ne4a280d20f0fb19bff4121a7, Column.GetDisplayName());
			}
		}
		
		private sealed partial class FieldFilter
		{
			public FieldFilter()
			{
			}
			
			public bool MatchesTitle(RemoteSiteModel.NamedField field)
			{
				// Ignores case under the invariant culture, so Title and TITLE match.
				return string.Equals(field.InternalName, mapping.GetInternalName(), StringComparison.InvariantCultureIgnoreCase);
			}
		}
		
		private sealed partial class HeaderFieldFilter
		{
			public HeaderFieldFilter()
			{
			}
			
			public bool MatchesFirstValue(RemoteSiteModel.ColumnMapping columnMapping)
			{
				// The three matchers compare the same stored name case-insensitively: the first
				// and third against a ColumnMapping's internal name, the second against a field's
				// internal name.
				return string.Equals(columnMapping.GetInternalName(), name, StringComparison.InvariantCultureIgnoreCase);
			}
			
			public bool MatchesSecondValue(RemoteSiteModel.NamedField field)
			{
				return string.Equals(field.InternalName, name, StringComparison.InvariantCultureIgnoreCase);
			}
			
			public bool MatchesThirdValue(RemoteSiteModel.ColumnMapping columnMapping)
			{
				return string.Equals(columnMapping.GetInternalName(), name, StringComparison.InvariantCultureIgnoreCase);
			}
		}
		
		private sealed partial class KeyMatcher
		{
			public KeyMatcher()
			{
			}
			
			public bool MatchesPrefixedKey(KeyValuePair<string, object> pair)
			{
				// A pair matches when its key equals one of three forms: key itself, key with
				// every Messages.dfd() regex match removed, or prefix followed by that stripped
				// key. All three comparisons ignore case. The regex runs once for each stripped
				// form.
				return pair.Key.Equals(key, StringComparison.InvariantCultureIgnoreCase) || 
					   pair.Key.Equals(Regex.Replace(key, Messages.dfd(), ""), StringComparison.InvariantCultureIgnoreCase) ||
					   pair.Key.Equals(prefix + Regex.Replace(key, Messages.dfd(), ""), StringComparison.InvariantCultureIgnoreCase);
			}
		}
		
		private sealed partial class ActivityEntryFilter
		{
			public ActivityEntryFilter()
			{
			}
			
			public bool MatchesType(ActivityLogEntry entry)
			{
				// Ordinal, case-sensitive comparison of the entry type.
				return string.Equals(entry.EntryType, entryType);
			}
		}
		
		private sealed partial class EntryFilter
		{
			public EntryFilter()
			{
			}
			
			public bool MatchesScope(ActivityLogEntry entry)
			{
				// Ordinal, case-sensitive comparison against scope.
				return string.Equals(entry.EntryType, scope);
			}
		}
		
		private sealed partial class ExtensionFilter
		{
			public ExtensionFilter()
			{
			}
			
			public bool MatchesLookup(string value)
			{
				// value must be non-null because Equals is called on it; a null extension simply
				// gives false.
				return value.Equals(extension, StringComparison.InvariantCultureIgnoreCase);
			}
		}
		
		private sealed partial class SourceMatcher
		{
			public SourceMatcher()
			{
			}
			
			public bool MatchesSource(ListInfo listInfo)
			{
				// Compares the list url with sourceName, ignoring case; the static string.Equals
				// accepts a null Url.
				return string.Equals(listInfo.Url, sourceName, StringComparison.InvariantCultureIgnoreCase);
			}
		}
		
		private sealed class ScanContext
		{
			public ScanContext()
			{
			}
		}
		
		private sealed partial class FolderScanState
		{
			public FolderScanState()
			{
			}
			
			public bool IsIncludedKey(KeyValuePair<string, int> pair)
			{
				// The Length check runs before Substring, so Prefix.Length + 1 is always a valid
				// start index; with prefix a and key ab, Substring(2) returns an empty string.
				// StartsWith here uses the current culture, while the other checks are ordinal.
				return pair.Key.StartsWith(scan.Prefix) && pair.Key.Length > scan.Prefix.Length &&
					   !Enumerable.Contains<string>(excludedKeys, pair.Key) &&
					   !pair.Key.Substring(scan.Prefix.Length + 1).Contains(Messages.bfd());
			}
		}
		
		private sealed partial class RowContext
		{
			public RowContext()
			{
			}
			
			/// <summary>
			/// The DataRow indexer returns DBNull for an empty cell, and DBNull.ToString() gives an
			/// empty string, so such a cell matches only an empty value.
			/// </summary>
			public bool MatchesIndexedValue(string value) => string.Equals(value, row[Messages.btn()].ToString());
		}
		
		private sealed partial class NameFilter
		{
			public NameFilter()
			{
			}
			
			public bool MatchesName(ListInfo listInfo)
			{
				// Compares the list url with name, ignoring case.
				return string.Equals(listInfo.Url, name, StringComparison.InvariantCultureIgnoreCase);
			}
		}
		#endregion
	}
}
