/*
 * Exports one list item, folder or file: Create picks a subclass by item kind, and RunAsync then
 * runs a fixed sequence. That sequence is locale lookup, the subclass initialize, check and export
 * steps, optional metadata output, a SQLite record insert or update, optional per-version export,
 * packaging, action logging and a statistics record. Subclasses supply the abstract steps and
 * share the protected fields, which start as empty strings, empty collections and a fresh session
 * GUID and are filled as the steps run. Helpers for date parsing, version filtering, relative
 * paths and URLs, and name de-duplication in a per-list cache serve those subclasses and the
 * version workers.
 */
using System;
using System.IO;
using System.Linq;
using System.Data.SQLite;
using System.Threading;
using System.Threading.Tasks;
using Diagnostics2;
using System.Collections.Generic;
using App.Resources;
using App.Sharepoint.Export;
using ExportApi;
using Converters;
using FileOptions = Pelvera.SPListX.Exporting.Model.FileOptions;

namespace ExportTasks
{
	internal abstract partial class ExportTaskBase
	{
		protected string CurrentItemName;
		protected string SourceAddress;
		protected readonly ItemExporter6 Settings;
		protected string Title;
		protected string Notes;
		protected internal string Destination;
		protected readonly string SourceKey;
		protected string Comment;
		/// <summary>
		/// Exposed as VersionMap; RunAsync runs the per-version metadata pass only when this holds
		/// at least one entry.
		/// </summary>
		protected readonly Dictionary<string, string> VersionIds;
		protected readonly List<ExportedFileInfo> ActionItemList;
		/// <summary>
		/// Starts true; RunAsync logs the action result only while it is true, and re-initializes
		/// per-file metadata for versions only once it is false.
		/// </summary>
		protected bool IsFirstExport;
		protected readonly Guid SessionGuid;
		protected readonly FolderStatistics ResultInfo;
		protected readonly ExportStatistics RecordData;
		/// <summary>
		/// Set by UpdateVersionCache from the session's per-list caches, or to a new empty cache
		/// when the list has none yet.
		/// </summary>
		protected ResolutionCaches VersionCache;
		protected readonly FileNameBuilder ExportContext;
		protected readonly ExportResultInfo StatisticsData;
		protected Guid LogGuid;
		protected string FileKey;
		protected string Author;
		/// <summary>
		/// Filled at the start of RunAsync from the web's locale, so TryParseDate and
		/// IsWithinDateRange see the right culture only after that step.
		/// </summary>
		protected internal int LocaleId;
		internal bool HasChanges;
		internal bool HasVersions;
		internal ItemExporter MetadataWriter;
		/// <summary>
		/// Handed to ZipWriter.QueueAsync when packaging is enabled; stays empty unless a subclass
		/// sets it.
		/// </summary>
		internal string ZipPath;

		internal ExportTaskBase(ExportFile item, SharePointListExporter session, string sourceKey, ItemExporter6 settings, IListItem options)
		{
			#region Constructors
            // Every string starts empty rather than null, so later IsNullOrEmpty checks and record
            // writes never meet a null from an unset field.
            CurrentItemName = string.Empty;
            SourceAddress = string.Empty;
            Title = string.Empty;
            Notes = string.Empty;
            Destination = string.Empty;
            Comment = string.Empty;
            VersionIds = new Dictionary<string, string>();
            ActionItemList = new List<ExportedFileInfo>();
            IsFirstExport = true;
            // Each task gets its own GUID, distinct from LogGuid, which is left at Guid.Empty
            // here.
            SessionGuid = Guid.NewGuid();
            ResultInfo = new FolderStatistics();
            RecordData = new ExportStatistics();
            StatisticsData = new ExportResultInfo();
            FileKey = string.Empty;
            ZipPath = string.Empty;
            
			#endregion

			#region Constructors
            ExportItem = item;
            ItemSource = item.GetSource();
            ExportSession = session;
            Settings = settings;
            SourceKey = sourceKey;
            Options = options;
            // Built last because it reads ExportItem, Options and Settings, which must already be
            // assigned above.
            ExportContext = new FileNameBuilder(ExportItem, Options, Settings.VersionOptionsRecord);
			#endregion
		}
		
		#region Methods

		/// <summary>
		/// The folder test runs first, so a folder inside a document library gets ItemExporter5; a
		/// non-folder item in a document library gets ItemExporter3, and any other item gets
		/// FileExporter.
		/// </summary>
		internal static ExportTaskBase Create(ExportFile item, SharePointListExporter session, string sourceKey, ItemExporter6 settings, IListItem options)
		{
			if (item.IsFolder())
			{
				return new ItemExporter5(item, session, sourceKey, settings, options);
			}
			else if (item.GetList().GetBaseType() == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary)
			{
				return new ItemExporter3(item, session, sourceKey, settings, options);
			}
			return new FileExporter(item, session, sourceKey, settings, options);
		}

		internal async Task RunAsync()
		{
			try
			{
				// The locale must be known before InitializeAsync and the export steps, since date
				// parsing and date-range filtering use LocaleId.
				LocaleId = await ItemSource.GetWeb().GetLocaleIdAsync();
				// The URL result is discarded here; the call is only awaited.
				await ExportItem.GetUrlAsync();
				await this.InitializeAsync();
				// When the subclass says the item cannot be exported, the export, metadata, record
				// and version steps are all skipped, but packaging, logging and PersistRecord
				// still run.
				if (await this.CanExportAsync())
				{
					await this.ExportItemAsync();

					if (this.ExportSettings.ExportType.HasFlag(ItemExporter6.ItemExportType.Metadata))
					{
						this.MetadataWriter = new ItemExporter(this);
						// With no destination the metadata path is left unresolved and the writer
						// keeps its own default.
						if (!string.IsNullOrEmpty(Destination))
							this.MetadataWriter.ResolveMetadataPath(FileSystem.PathHelper.GetParentDirectory(Destination));

						await this.MetadataWriter.ExportItemsAsync();
					}

					// Runs after ExportItemAsync so the stored record carries the destination and
					// author that the export filled in.
					await this.SaveRecordAsync();

					// ShouldExportVersion can switch ExportFileType to LatestVersion, which skips
					// this whole version pass.
					if (ExportFileType == SharePointListExporter.FileType.AllVersions)
					{
						await this.EnumerateVersionsAsync();
						if (this.VersionMap.Count > 0 && (await ExportItem.GetUrlAsync()) != null)
						{
							// Metadata is re-initialized for the versions only when per-file
							// metadata is enabled, the item is not a first export and a writer
							// exists.
							if (SharePointListExporter.TaskSettings.Metadata.CreateMetadataForEachFile && !this.IsFirstExport && this.MetadataWriter != null)
							{
								await this.MetadataWriter.InitializeExportAsync();
							}
							if (this.ExportSettings.ExportType.HasFlag(ItemExporter6.ItemExportType.Metadata))
							{
								// The null-conditional guards a missing writer; awaiting the null
								// task it would return would throw and land in the catch below.
								await (this.MetadataWriter?.ProcessItemsAsync());
							}
						}
					}
				}

				// A null ZipWriter skips packaging even when packaging is enabled.
				if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && this.ZipWriter != null)
				{
					await this.ZipWriter.QueueAsync(this.ZipPath);
				}

				if (this.IsFirstExport)
				{
					this.LogActionResult();
				}

				this.PersistRecord();
			}
			catch (Exception ex)
			{
				// Any failure in the sequence is logged with the message and not rethrown, so the
				// returned task completes normally and later steps are skipped.
				DiagnosticLogger.GetInstance().WriteError(this.LogId, StringTable.DecodeAt5732Len24(), StringTable.ReadText277(), new string[] {ex.Message});
			}
		}

		
		protected abstract Task InitializeAsync();

		protected abstract Task<bool> CanExportAsync();

		protected abstract Task ExportItemAsync();

		protected abstract Task PrepareAsync();

		protected abstract Task ExecuteAsync();

		protected internal virtual async Task EnumerateVersionsAsync()
		{
			try
			{
				var versionfiles = await ExportItem.GetVersionsAsync();

				// The queued tally is raised by the full version count before any version is
				// processed, using an atomic add because tasks can run in parallel.
				Interlocked.Add(ref ExportSession.Progress.QueuedTally, versionfiles.Count);

				foreach (var version in versionfiles)
				{
					// Versions are exported one at a time, each through its own worker that shares
					// this task's state.
					var versionItem = new ExportWorker(version, this);
					await versionItem.ExportItemAsync();                     
				}
				// Level is set to 1 only if HasVersions is true once every version has been
				// handled.
				if (ExportFileType == SharePointListExporter.FileType.AllVersions && HasVersions)
					RecordData.Level = 1;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.DecodeAt35566Len44(), new string[] {ex.Message});
			}
		}

		/// <summary>
		/// Returns true once any parse succeeds. It tries the item's locale, then the current
		/// culture, both assuming and converting to UTC, and finally the invariant culture. Empty
		/// input returns false with MinValue. A failing invariant parse throws into the catch,
		/// which also returns false and MinValue.
		/// </summary>
		internal static bool TryParseDate(string value, int localeId, out DateTime result, Guid logGuid)
		{
			try
			{
				if (!string.IsNullOrEmpty(value))
				{
					var _culture = new System.Globalization.CultureInfo(localeId, false);

					// For example, a string written in the site's locale parses here; one in the
					// machine's format falls through to the current-culture attempt.
					if (!DateTime.TryParse(value, _culture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out result))
					{
						if (!DateTime.TryParse(value, System.Globalization.CultureInfo.CurrentCulture, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal, out result))
						{
							result = DateTime.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
							// Unlike the first two attempts, this parse does not use the UTC
							// styles.
							if (result == DateTime.MinValue)
							{
								result = Convert.ToDateTime(value, System.Globalization.CultureInfo.InvariantCulture);
							}
						}
					}
					return true;
				}
				result = DateTime.MinValue;
				return false;
			}
			catch (Exception ex)
			{
				result = DateTime.MinValue;
				DiagnosticLogger.GetInstance().WriteError(logGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt33636Length16(), new string[] {ex.Message, ex.StackTrace});
				return false;
			}
		}
		
		/// <summary>
		/// Builds one action log entry from the item and its ResultInfo; a first export goes to the
		/// item log, and otherwise only a negative Revision goes to the error log and raises the
		/// error count.
		/// </summary>
		private void LogActionResult()
		{
			try
			{
				var actionLogSettings = new ActionLogEntry();
				actionLogSettings.SourceIndex = ResultInfo.DepthLevel;

				if (!string.IsNullOrEmpty(this.SourceAddress))
				{
					// The URL is decoded before the base URL is cut from it, so escaped slashes
					// count as separators below.
					actionLogSettings.ActionSourceAbsoluteURL = System.Web.HttpUtility.UrlDecode(this.SourceUrl);
				}

				if (!string.IsNullOrEmpty(actionLogSettings.ActionSourceAbsoluteURL))
				{
					// The base URL is everything before the last slash; for a URL with no slash it
					// stays unset.
					int index = actionLogSettings.ActionSourceAbsoluteURL.LastIndexOf('/');
					if (index > -1)
					{
						actionLogSettings.ActionSourceBaseURL = actionLogSettings.ActionSourceAbsoluteURL.Substring(0, index);
					}
				}

				actionLogSettings.ActionItemName = this.ItemName;
				actionLogSettings.ActionDestination = this.Destination;
				actionLogSettings.ActionFileVersion = this.Item.GetVersionLabel();
				actionLogSettings.ActionFileSize = ResultInfo.ByteCount.ToString();
				actionLogSettings.ActionResult = ResultInfo.Revision;
				actionLogSettings.ActionRemarks = ResultInfo.Owner;
				actionLogSettings.ActionResolutionTip = ResultInfo.Title;
				actionLogSettings.ActionStatus = ResultInfo.Path;
				actionLogSettings.ActionItemType = ResultInfo.ItemCount;
				actionLogSettings.ActionID = this.Item.GetId();

				if (this.IsFirstExport)
				{
					this.Session.LogItemRecord(actionLogSettings);
				}
				else
				{
					if (ResultInfo.Revision < 0)
					{
						this.Session.ErrorLog.WriteAction(actionLogSettings);
						this.Session.IncrementErrorCount();
					}
				}
			}
			catch (Exception ex)
			{
				// The error entry reads the list URL by blocking on its task with .Result.
				DiagnosticLogger.GetInstance().WriteError(this.LogId, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt1216Length36(), new string[] {this.ItemName, this.Item.GetId(), this.Item.GetList().GetUrlAsync().Result, ex.Message});
			}
		}

		/// <summary>
		/// Looks up an existing row for this item id and source address, then prepares an INSERT
		/// when none is found or an UPDATE otherwise, binding the same six parameters either way.
		/// </summary>
		protected async Task SaveRecordAsync()
		{
			try
			{
				int count = 0;
				SQLiteCommand command;

				var sourceAddress = this.SourceAddress;
				this.ExportItem.GetVersionLabel();
				var exportedOn = DateTime.UtcNow;
				// The address is wrapped in the table's quote text and escaped before it is placed
				// in the query string; the item id is concatenated unescaped.
				var query = string.Format(StringTable.ReadText247() + this.ExportItem.GetId() + StringTable.ReadText248(), UrlExtensions.EscapeQueryText(StringTable.ReadText249() + sourceAddress + StringTable.ReadText249()));
				// count receives the value returned by ReadEntities, which replaces whatever the
				// callback's increments produced.
				count = await this.ExportSession.Database.ReadEntities<ItemVersionRecord>(new SQLiteCommand(query), c => count++);

				if (count == 0)
				{
					string insertCommand = string.Format(StringTable.ReadText250(), StringTable.ReadInsertFormatValue());
					command = new SQLiteCommand(insertCommand);
				}
				else
				{
					string updateCommand = string.Format(StringTable.ReadText255());
					command = new SQLiteCommand(updateCommand);
				}

				command.Parameters.AddWithValue(StringTable.ReadIdParameterName(), this.ExportItem.GetId( ));
				command.Parameters.AddWithValue(StringTable.ReadAddressParameterName(), sourceAddress);
				command.Parameters.AddWithValue(StringTable.ReadText251(), this.Destination);
				// The stored location is the folder holding the database file, not the export
				// destination.
				command.Parameters.AddWithValue(StringTable.ReadText252(), Path.GetDirectoryName(SharePointListExporter.DatabasePath));
				command.Parameters.AddWithValue(StringTable.ReadText253(), exportedOn);
				command.Parameters.AddWithValue(StringTable.ReadText254(), this.Author);

				// The prepared command is passed first to SubmitCommandAsync and then to
				// EnqueueWriteAsync.
				await this.ExportSession.Database.SubmitCommandAsync(command);
				await this.ExportSession.Database.EnqueueWriteAsync(command);
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.DecodeAt14252Len60(), new string[] {ex.Message});
			}
		}

		/// <summary>
		/// Walks up the parent directories of path until one equals the current item's LocalPath,
		/// then strips that root plus the root suffix. For example, with root C:\out, the path
		/// C:\out\a\b.txt reaches C:\out on the second step. A path outside the root yields an
		/// empty string, as does a path equal to the root.
		/// </summary>
		protected string GetRelativePath(string path)
		{
			string relativePath = string.Empty;
			try
			{
				string parent = string.Empty;
				string current = path;
				do
				{
					parent = Path.GetDirectoryName(current);
					current = parent;
					if (parent == this.ExportSettings.CurrentItem.LocalPath)
					{
						relativePath = this.RemoveRootPrefix(path, this.ExportSettings.CurrentItem.LocalPath);
						break;
					}
				} while (string.IsNullOrEmpty(parent) == false);

				if (this.ExportSettings.CurrentItem.LocalPath == path)
				{
					relativePath = path.Replace(this.ExportSettings.CurrentItem.LocalPath, string.Empty);
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt32500Length40(), new string[] {ex.Message});
			}
			return relativePath;
		}

		/// <summary>
		/// Resolves url against the list's web URL, removes every occurrence of the current item's
		/// server-relative URL and trims leading slashes; any failure is logged and returns an
		/// empty string.
		/// </summary>
		protected internal string GetRelativeUrl(string url)
		{
			string relativeUrl = string.Empty;
			try
			{
				relativeUrl = UrlExtensions.GetAbsoluteUrl(new Uri(ExportItem.GetList().GetWeb().GetUrl()), url).Replace(this.Settings.CurrentItem.ServerRelativeUrl, string.Empty).TrimStart('/');
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt36192Length32(), new string[] {ex.Message});
			}
			return relativeUrl;
		}

		/// <summary>
		/// Replace removes every occurrence of root plus suffix, not just a leading one; a failure
		/// returns an empty string.
		/// </summary>
		private string RemoveRootPrefix(string path, string root)
		{
			try
			{
				var prefix = root + StringTable.ReadRootSuffix();
				string replacement = string.Empty;
				return path.Replace(prefix, replacement);

			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt2764Length24(), new string[] {ex.Message});

				return string.Empty;
			}
		}

		/// <summary>
		/// Compares calendar dates only, inclusive at both ends, so a time late on the end day
		/// still passes; blank or unparsable values return false.
		/// </summary>
		internal bool IsWithinDateRange(DateTime start, DateTime end, string value)
		{
			try
			{
				if (!string.IsNullOrWhiteSpace(value))
				{
					// This initial value is overwritten by TryParseDate, which sets MinValue on
					// failure.
					var parsed = DateTime.UtcNow;
					if (TryParseDate(value, LocaleId, out parsed, this.LogGuid))
					{
						return parsed.Date >= start.Date && parsed.Date <= end.Date;
					}
				}
				return false;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt2164Length58(), new string[] {ex.Message});
			}
			return false;
		}

		/// <summary>
		/// Decides from the task-wide version setting whether the current version is exported. All
		/// versions always pass; a version or date range is checked inclusively; major versions
		/// pass by a divisibility test; current-only passes and switches the file type. Unlisted
		/// modes and any exception return false.
		/// </summary>
		protected bool ShouldExportVersion()
		{
			try
			{
				if (SharePointListExporter.TaskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.AllVersions)
				{
					return true;
				}
				else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.RangeOfVersion)
				{
					var version = Convert.ToDouble(ExportItem.GetVersionId());
					// If either range bound is blank, both stay 0, so the closed-range test only
					// admits a version of 0.
					double start = 0, end = 0;
					if (!string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.VersionStartRange.Trim()) && !string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.VersionEndRange.Trim()))
					{
						start = ExportFile.ParseVersion(SharePointListExporter.TaskSettings.FileOptions.VersionStartRange.Trim());
						end = ExportFile.ParseVersion(SharePointListExporter.TaskSettings.FileOptions.VersionEndRange.Trim());
					}
					if (RangeExtensions.IsInRange(version, start, end, SharePointListExporter.Range.Closed))
						return true;
				}
				else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.RangeOfDate)
				{
					return this.IsWithinDateRange(SharePointListExporter.TaskSettings.FileOptions.VersionStartDate,
						SharePointListExporter.TaskSettings.FileOptions.VersionEndDate, this.ExportItem.GetModifiedDate( ));
				}
				else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.MajorVersions)
				{
					// The version id must convert to an integer here; a fractional id throws into
					// the catch and returns false.
					if (Convert.ToInt32(ExportItem.GetVersionId()) % 512 == 0)
					{
						return true;
					}
				}
				else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.CurrentVersionOnly)
				{
					// Switching to LatestVersion here also stops RunAsync from enumerating the
					// other versions.
					ExportFileType = SharePointListExporter.FileType.LatestVersion;
					return true;
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt4824Length54(), new string[] {ex.Message});
			}
			return false;
		}

		/// <summary>
		/// Resolves a unique name for FileKey in the list's URL-to-name cache and stores the name
		/// and its prefix on RecordData.
		/// </summary>
		protected void UpdateVersionCache()
		{
			try
			{
				// A cache created below when the list has none is not put into
				// ResolutionCachesByIndex by this method.
				this.ExportSession.ResolutionCachesByIndex.TryGetValue(this.Settings.CurrentItem.ListId, out this.VersionCache);
				if (this.VersionCache == null)
				{
					this.VersionCache = new ResolutionCaches( );
				}
				ReferrerResolver resolver = new ReferrerResolver(this.VersionCache.UrlNameMap, this.ExportItem);
				string prefix = string.Empty;
				string resolvedName = resolver.ResolveFromPath(ref prefix, this.FileKey);
				string uniqueName = string.Empty;
				string existingName = string.Empty;

				// A key that is already mapped gets prefix, separator and a fresh unique id, and
				// TryUpdate replaces the entry only if it still holds the value just read.
				if (this.VersionCache.UrlNameMap.TryGetValue(this.FileKey, out existingName))
				{
					uniqueName = prefix + StringTable.DecodeAt22874Len4() + UniqueIdGenerator.GenerateUniqueId();
					this.VersionCache.UrlNameMap.TryUpdate(this.FileKey, uniqueName, existingName);
					resolvedName = uniqueName;
				}
				else
				{
					// TryAdd leaves an entry added in the meantime in place, while resolvedName is
					// still used for this record.
					this.VersionCache.UrlNameMap.TryAdd(this.FileKey, resolvedName);
				}
				this.RecordData.ContentType = resolvedName;
				this.RecordData.Tag = prefix;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt36026Length24(), new string[] {ex.Message});
			}
		}

		/// <summary>
		/// Case-insensitive suffix test against every entry of ExportLogColumnsList; an empty list
		/// returns false, and a null name throws into the catch and returns false.
		/// </summary>
		internal bool MatchesExcludedSuffix(string name)
		{
			try
			{
				return this.ExportSettings.ExportLogColumnsList.Any(suffix => name.EndsWith(suffix, StringComparison.InvariantCultureIgnoreCase));
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogId, StringTable.DecodeAt5732Len24(), StringTable.ReadTextAt34988Length72(), new string[] {this.Item.GetId(), ex.Message});
			}
			return false;
		}

		/// <summary>
		/// Copies the destination, sizes, version label, id, names and ResultInfo fields into
		/// RecordData and writes it through the session's statistics writer; ExportedBytes is set
		/// only when Revision is positive.
		/// </summary>
		protected void PersistRecord()
		{
			try
			{
				this.RecordData.SiteTitle = this.Destination;
				this.RecordData.OutputFolder = this.ResultInfo.ByteCount.ToString();
				this.RecordData.SiteUrl = ExportItem.GetVersionLabel();
				this.RecordData.Status = ExportItem.GetId();
				this.RecordData.ListUrl = this.CurrentItemName;
				this.RecordData.ListDescription = this.ResultInfo.Path;
				this.RecordData.Owner = this.ResultInfo.Owner;
				this.RecordData.Author = string.Empty;
				this.RecordData.ListTitle = this.SourceAddress;
				this.RecordData.ExitCode = 0;
				// Category and FolderPath are fixed values from the string table, not taken from
				// the item.
				this.RecordData.Category = StringTable.ReadCategoryValue();
				this.RecordData.FolderPath = StringTable.ReadFolderPathValue();
				this.RecordData.Notes = string.Empty;
				this.RecordData.TotalBytes = this.ResultInfo.ByteCount;

				if (this.RecordData.Revision > 0)
				{
					this.RecordData.ExportedBytes = this.ResultInfo.ByteCount;
				}

				this.ExportSession.StatisticsWriter.Write(this.RecordData);
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetInstance().WriteError(this.LogGuid, StringTable.DecodeAt5732Len24(), StringTable.DecodeAt23390Len54(), new string[] {this.SourceUrl, this.Destination, ex.Message});
			}
		}

		#endregion

		#region Properties

		internal ItemExporter6 ExportSettings => this.Settings;

		internal string SourceUrl => this.SourceAddress;

		internal string ItemName => this.CurrentItemName;

		internal SharePointListExporter Session => this.ExportSession;

		internal string JobKey => this.SourceKey;

		internal bool IsInitialExport => this.IsFirstExport;

		internal Dictionary<string, string> VersionMap => this.VersionIds;
		
		internal List<ExportedFileInfo> ActionItems => this.ActionItemList;

		internal Guid SessionId => this.SessionGuid;
		
		internal ExportFile Item => this.ExportItem;

		internal FileNameBuilder Context => this.ExportContext;

		internal Guid LogId => this.LogGuid;

		internal FolderStatistics ItemResult => this.ResultInfo;

		internal ExportStatistics ExportRecord => this.RecordData;

		internal ExportResultInfo Statistics => this.StatisticsData;
		
		/// <summary>
		/// Left null unless set; RunAsync then skips packaging.
		/// </summary>
		internal ZipArchiveWriter ZipWriter { get; set; }
		#endregion
	}
}
