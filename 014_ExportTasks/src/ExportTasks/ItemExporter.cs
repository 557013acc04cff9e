/*
 * Builds metadata rows for one list item and hands them to the shared exporter's
 * MetadataInputQueue, paired with this exporter. Current field values take the path
 * ExportItemsAsync, then LoadFieldDefinitionsAsync, then ProcessFieldMapAsync. Version history
 * takes the path ProcessItemsAsync, then GetVersionsAsync, then BuildItemRecordsAsync.
 * InitializeExportAsync resolves the metadata folder, opens a temporary writer and registers it in
 * FinalMetadataFolders; FinalizeExport later reads that entry, completes the file and moves it to
 * its final path. The calls share the lazily loaded timeZoneId, the cached siteProperties and
 * permissionDescription, and the current metadataWriter. Most failures are logged and swallowed
 * instead of thrown.
 */
using System;
using System.IO;
using System.Linq;
using System.Web;
using System.Xml;
using System.Threading;
using System.Threading.Tasks;
using System.ComponentModel;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.Threading.Tasks.Dataflow;
using System.Web.Services.Protocols;
using OpenXml = DocumentFormat.OpenXml;

using Microsoft.SharePoint.Client;

using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using ExcelExport;
using ExportApi;
using FileSystem;
using MetadataFileWriters;
using PermissionExport;


namespace ExportTasks
{
	internal partial class ItemExporter
	{
		/// <summary>
		/// Owning task; supplies the log id, item name, VersionMap, action items and the HasChanges
		/// flag that ExportCompleted reports.
		/// </summary>
		readonly ExportTaskBase exportTask;

		readonly FolderStatistics folderStatistics;

		/// <summary>
		/// Shared export settings: export type flags, metadata column lists, the IdByTitle and
		/// ItemsById lookup tables, the row counter and the MetadataInputQueue that receives
		/// finished records.
		/// </summary>
		readonly ItemExporter6 exporter;

		readonly string sourceUrl;
		/// <summary>
		/// BuildItemRecordsAsync loads this once and reuses it for every version, while
		/// ProcessFieldMapAsync fetches it fresh on each call and sets it to null afterwards.
		/// </summary>
		string permissionDescription;
		readonly string destination;
		readonly string jobKey;

		/// <summary>
		/// Starts as the exporter's shared MetadataFile; CreateMetadataWriter replaces it with a
		/// writer on a per-item temporary file.
		/// </summary>
		ExportSession metadataWriter;

		/// <summary>
		/// Folder that receives the final metadata file; set by ResolveMetadataPath and left
		/// unchanged when neither export type branch applies.
		/// </summary>
		string metadataPath;
		/// <summary>
		/// Final file path built by OpenMetadataFile; FinalizeExport deletes any file already there
		/// and moves the temporary file onto it.
		/// </summary>
		string metadataFilePath;

		SpreadsheetWriter2 spreadsheetWriter;

		/// <summary>
		/// The empty list created in the constructor is replaced by the task's ActionItems list
		/// before the constructor returns.
		/// </summary>
		readonly List<ExportedFileInfo> actionItems;

		/// <summary>
		/// Sharing-link properties of the item, read only for SharePoint Online;
		/// BuildItemRecordsAsync reads them once, ProcessFieldMapAsync rereads them on every call.
		/// </summary>
		Dictionary<string, string> siteProperties;

		/// <summary>
		/// -1 marks "not loaded"; the first export call fills it from the web's GetLcidAsync, and
		/// the value is then passed to date parsing and to MetadataResolver.
		/// </summary>
		int timeZoneId;

		/// <summary>
		/// Copies everything it needs from the task, so the task must already hold its settings,
		/// session, item and result objects; the version hooks come from the item through GetHooks.
		/// </summary>
		internal ItemExporter(ExportTaskBase task)
		{
			permissionDescription = string.Empty;
			metadataPath = string.Empty;
			metadataFilePath = string.Empty;
			actionItems = new List<ExportedFileInfo>();
			timeZoneId = -1;

			this.exportTask = task;

			this.folderStatistics = task.ItemResult;
			this.exporter = task.ExportSettings;
			this.settings = task.Session;
			this.session = task.Item;
			this.version = session.GetHooks();
			this.sourceUrl = task.SourceUrl;
			this.destination = task.Destination;
			this.jobKey = task.JobKey;

			// Acts as the writer until InitializeExportAsync or ProcessFieldMapAsync swaps in a
			// per-item one.
			this.metadataWriter = exporter.MetadataFile;

			this.actionItems = exportTask.ActionItems;
		}

		/// <summary>
		/// Exports current values: fills timeZoneId if needed, then, only when settings.csg is set,
		/// reads the field values (on the initial export only) and passes them to
		/// ProcessFieldMapAsync. Any exception is logged and not rethrown.
		/// </summary>
		internal async Task ExportItemsAsync()
		{
			try
			{
				if (this.timeZoneId == -1)
				{
					this.timeZoneId = await this.session.GetWeb().GetLcidAsync();
				}

				if(settings.csg)
				{
					// On a later export the map is empty, so ProcessFieldMapAsync still emits one
					// row holding only the folder, sharing and permission columns.
					Dictionary<FieldKey, FieldCellValue> fieldMap = exportTask.IsInitialExport ? (await LoadFieldDefinitionsAsync()) : (new Dictionary<FieldKey, FieldCellValue>());
					await ProcessFieldMapAsync(fieldMap);
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.Е(),
					ex.Message);
			}
		}

		/// <summary>
		/// Exports version history: fetches every version of the item plus per-column values and
		/// turns them into one record per VersionMap entry. An exception from GetLcidAsync reaches
		/// the caller, while both callees log their own errors.
		/// </summary>
		internal async Task ProcessItemsAsync()
		{
			if (this.timeZoneId == -1)
			{
				this.timeZoneId = await this.session.GetWeb().GetLcidAsync();
			}

			// The item's GetObjectId value is what GetVersionsAsync receives as its listUrl
			// argument.
			ExportBatch batch = await GetVersionsAsync(session.GetObjectId());
			await BuildItemRecordsAsync(batch);
		}



		/// <summary>
		/// Builds one field dictionary per VersionMap entry, keyed by the entry's value, which must
		/// equal the LocalPath of that version's batch records. Each dictionary holds action-item
		/// columns, an empty ReadText358 column, optional sharing and permission columns, then the
		/// batch values. The whole set is sent in a single message, even when it is empty.
		/// </summary>
		async Task BuildItemRecordsAsync(ExportBatch batch)
		{
			try
			{
				string formattedValue = "";
				Dictionary<string, Dictionary<string, string>> records = new Dictionary<string, Dictionary<string, string>>();

				// GetVersionsAsync always returns a batch, though it may contain no items.
				if(batch != null)
				{
					foreach (var versionEntry in exportTask.VersionMap)
					{
						try
						{
							#region Create MetaData
							Dictionary<string, string> fields = new Dictionary<string, string>();

							// Deferred query; it is enumerated only in the value loop below, after
							// the fixed columns are in place.
							IEnumerable<ExportedFileInfo> versionValues = batch.Items.Where(value => value.LocalPath == versionEntry.Value);

							// Action items are matched on the same LocalPath; ServerUrl becomes
							// the column key and FolderName the value.
							foreach (var actionItem in actionItems.Where(value => value.LocalPath == versionEntry.Value))
							{
								// Dictionary.Add throws on a repeated key, which sends this whole
								// version into the outer catch so that it gets no record.
								fields.Add(actionItem.ServerUrl, actionItem.FolderName);
							}

							fields.Add(StringTable.ReadText358(), string.Empty);

							// Sharing-link columns exist only for SharePoint Online. The
							// properties are fetched once and reused for every version, and a
							// missing key yields an empty string.
							if (this.version.GetObjectVersion() == Pelvera.SharePoint.Core.SPVersionFamily.SPO)
							{
								if(siteProperties == null)
								{
									siteProperties = this.session.GetSharingLinks();
								}

								fields.Add(StringTable.ReadText353(), (this.siteProperties.ContainsKey(StringTable.DecodeAt20972Len12()) ? this.siteProperties[StringTable.DecodeAt20972Len12()] : ""));
								fields.Add(StringTable.ReadText354(), (this.siteProperties.ContainsKey(StringTable.DecodeAt19894Len32()) ? this.siteProperties[StringTable.DecodeAt19894Len32()] : ""));
								fields.Add(StringTable.ReadText355(), (this.siteProperties.ContainsKey(StringTable.DecodeAt18120Len32()) ? this.siteProperties[StringTable.DecodeAt18120Len32()] : ""));
								fields.Add(StringTable.ReadText356(), (this.siteProperties.ContainsKey(StringTable.DecodeAt16644Len26()) ? this.siteProperties[StringTable.DecodeAt16644Len26()] : ""));
								fields.Add(StringTable.ReadText357(), (this.siteProperties.ContainsKey(StringTable.DecodeAt1414Len26()) ? this.siteProperties[StringTable.DecodeAt1414Len26()] : ""));
							}

							// Both permission flags must be set. The description is fetched only
							// while it is empty, so one lookup serves all versions.
							if(SharePointListExporter.TaskSettings.PermissionOptions.ExportPermission && SharePointListExporter.TaskSettings.PermissionOptions.ExportItemPermissions)
							{
								if (string.IsNullOrEmpty(permissionDescription))
								{
									permissionDescription = await new PermissionSource(this.session, this.jobKey).GetDescriptionAsync();
								}

								fields.Add(StringTable.Ρ(), permissionDescription);

								if(SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
								{
									string inheritedValue = string.Empty;

									// Up to WSS2013 the inherited column is added but left empty;
									// newer versions get one of two string-table values, chosen by
									// HasUniquePermissionsAsync.
									if (this.version.GetObjectVersion() > Pelvera.SharePoint.Core.SPVersionFamily.WSS2013)
									{
										inheritedValue = (await this.session.HasUniquePermissionsAsync()) ? StringTable.Τ() : StringTable.Υ();
									}

									fields.Add(StringTable.Φ(), inheritedValue);
								}
							}

							foreach (var versionValue in versionValues)
							{
								try
								{
									// Version records keep their value in FolderName. Values that
									// parse as a boolean are reformatted; anything else is copied
									// as is.
									if (bool.TryParse(versionValue.FolderName, out bool parsedValue))
									{
										if (SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Count > 0)
										{
											// Each pass overwrites formattedValue, so only the
											// last custom format in the list decides between the
											// plain bool text and ToYesNo; with two formats where
											// the second differs from the string-table value, the
											// result is ToYesNo.
											foreach (var customFormat in SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats)
											{
												formattedValue = customFormat.customFormat == StringTable.DecodeAt30326Len20() ? parsedValue.ToString() : Converters.BooleanConverter.ToYesNo(parsedValue);
											}
										}
										else
										{
											formattedValue = Converters.BooleanConverter.ToYesNo(parsedValue);
										}
									}
									else
									{
										formattedValue = versionValue.FolderName;
									}

									// A repeated ServerUrl throws here and is logged for that
									// value alone, so the version's remaining fields are still
									// added.
									fields.Add(versionValue.ServerUrl, formattedValue);
								}
								catch (Exception ex)
								{
									DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt12160Len64(),
										session.GetObjectId(), ex.Message);
								}
							}
							
							#endregion

							// A repeated VersionMap value throws here and is logged by the catch
							// below, keeping the record that was added first.
							records.Add(versionEntry.Value, fields);

							// Interlocked keeps the shared row counter correct while other threads
							// update it.
							Interlocked.Increment(ref exporter.ItemDataRecord.RowCount);
							fields = null;
							versionValues = null;
						}
						catch (Exception ex)
						{
							DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt12160Len38(),
								session.GetObjectId(), ex.Message, ex.StackTrace);
						}
					}
				}

				// Set before the send, even when no version produced a record; ExportCompleted
				// reads this flag.
				exportTask.HasChanges = true;

				// Sends the records together with this exporter; SendAsync completes once the
				// target block accepts or declines the message.
				await exporter.MetadataInputQueue.SendAsync(new Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>(records, this)).ConfigureAwait(false);

				formattedValue = null;
				records = null;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), session.GetObjectId(), StringTable.DecodeAt12160Len38(),
					ex.Message);
			}
		}

		/// <summary>
		/// With both the Content and Metadata flags, itemFolder is used unless settings ask for a
		/// separate metadata path; with Metadata alone the configured path is always used; with
		/// neither flag, metadataPath keeps its previous value.
		/// </summary>
		internal void ResolveMetadataPath(string itemFolder)
		{
			try
			{
				if (this.exporter.ExportType.HasFlag(ItemExporter6.ItemExportType.Content) && this.exporter.ExportType.HasFlag(ItemExporter6.ItemExportType.Metadata))
				{
					if (SharePointListExporter.TaskSettings.Metadata.UseDifferentPathForMetadata)
					{
						this.metadataPath = SharePointListExporter.TaskSettings.Metadata.MetadataFileExportPath;
					}
					else
					{
						this.metadataPath = itemFolder;
					}
				}

				else if (this.exporter.ExportType.HasFlag(ItemExporter6.ItemExportType.Metadata))
				{
					this.metadataPath = SharePointListExporter.TaskSettings.Metadata.MetadataFileExportPath;
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt31600Length64(), ex.Message);
			}
		}

		/// <summary>
		/// Per-item setup, whose steps run in order: resolve the folder, create a temporary writer,
		/// open or append to the file, start a sheet with the ColumnInternalNamesList header, then
		/// register temporary path to final folder. A failure skips every later step, leaving no
		/// FinalMetadataFolders entry for FinalizeExport to find.
		/// </summary>
		internal async Task InitializeExportAsync()
		{
			try
			{
				ResolveMetadataPath(await GetItemFolderAsync());

				CreateMetadataWriter();

				this.OpenMetadataFile();

				this.metadataWriter.StartSheet();

				this.metadataWriter.WriteHeaderRow(this.exporter.ColumnInternalNamesList);

				// TryAdd keeps the first folder registered for a given writer path and ignores
				// later ones.
				this.settings.FinalMetadataFolders.TryAdd(metadataWriter.WriterPath, this.metadataPath);
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt8308Len50(), session.GetObjectId(), ex.Message);
			}
		}

		/// <summary>
		/// Maps the item's position inside its list to a folder under jobKey. The path after the
		/// list prefix is cut at the last string-table separator, dropping the item's own name, and
		/// the remaining separators are swapped for the second string-table value. Returns an empty
		/// string on failure.
		/// </summary>
		async Task<string> GetItemFolderAsync()
		{
			string folder = string.Empty;
			try
			{
				string itemUrl = (await session.GetServerRelativePath());
				string listUrl = (await session.GetList().GetServerRelativePath());
				// Replace strips every occurrence of the list path, not just a leading one; for
				// example "/L/a/b" with list "/L" becomes "a/b" after trimming slashes.
				string relativePath = itemUrl.Replace(listUrl, "").Trim('/');

				string folderPath = string.Empty;
				if (relativePath != "" && relativePath.Contains(StringTable.ә()))
				{
					folderPath = relativePath.Substring(0, relativePath.LastIndexOf(StringTable.ә()));
					folderPath = folderPath.Replace(StringTable.ә(), StringTable.д());
				}

				// Items that are not in a subfolder land directly in the jobKey folder.
				string itemFolder = string.IsNullOrEmpty(folderPath) ? jobKey : System.IO.Path.Combine(jobKey, folderPath);

				folder = itemFolder;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt8974Len74(),
					session.GetObjectId(), ex.Message);
			}

			return folder;
		}

		/// <summary>
		/// Queries the Lists web service for the item's versions, adds one date record per version,
		/// then fetches each metadata column in parallel and adds one value record per column per
		/// version. Errors are logged, and whatever batch was built so far is returned.
		/// </summary>
		async Task<ExportBatch> GetVersionsAsync(string listUrl)
		{
			ExportBatch batch = new ExportBatch();

			try
			{
				using (var lists = new Pelvera.SharePoint.Core.ListManagement.Lists(version))
				{
					// The service URL is the web URL followed by a string-table suffix.
					lists.Url = string.Concat(session.GetList().GetWeb().GetObjectUrl(), StringTable.ReadText404());

					#region "-- Get File Version From Server --"
					if(session.GetList() != null)
					{
						XmlNode versionNodes = await Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetVersionCollectionAsync(lists, session.GetList().GetObjectId().ToString(), listUrl, StringTable.ReadText006());

						foreach (XmlElement versionElement in versionNodes.ChildNodes)
						{
							// Versions without the version attribute are skipped here and in
							// AddColumnVersions, so both loops work on the same set.
							if (versionElement.Attributes[StringTable.ReadText006()] == null)
							{
								continue;
							}

							await AddDateFieldAsync(versionElement, batch);
						}

						DiagnosticLogger.GetActiveLogWriter().WriteLine(Guid.Empty, StringTable.ReadText007(), StringTable.ReadText009(),
							StringTable.ReadText010(), session.GetList().ReadTitle(), StringTable.DecodeAt2422Len46());

						// At most twice the processor count of columns are fetched at once, and
						// each delegate blocks on its own service call.
						Parallel.ForEach(exporter.MetadataColumnItems, new ParallelOptions { MaxDegreeOfParallelism = Environment.ProcessorCount * 2 }, column =>
						{
							AddColumnVersions(lists, versionNodes, listUrl, batch, column);
						});
					}
					#endregion
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText009(),
					StringTable.ReadText012() + session.GetList().GetObjectId().ToString(), StringTable.ReadText013() + listUrl, ex.Message);
			}

			return batch;
		}

		/// <summary>
		/// Walks the version list and this column's history in step. versionIndex points into
		/// fieldVersions, and on a date mismatch AddVersionFieldAsync lowers it so the increment
		/// below leaves it unchanged. For versions v1, v2, v3 and field entries f1, f3: v1 matches
		/// f1 (index becomes 1), v2 fails against f3 (stays 1), v3 matches f3.
		/// </summary>
		void AddColumnVersions(Pelvera.SharePoint.Core.ListManagement.Lists lists, XmlNode versionNodes, string listUrl, ExportBatch batch, FieldKey column)
		{
			// AddDateFieldAsync already writes a record for every version under this same name as
			// its key.
			if (column.GetInternalName() == StringTable.ReadText003())
			{
				return;
			}

			try
			{
				string fieldAttribute = column.GetInternalName();
				// One internal name is queried under a different attribute name; fieldAttribute is
				// also the attribute read from each returned entry.
				if (fieldAttribute == StringTable.ReadText004())
				{
					fieldAttribute = StringTable.ReadText005();
				}

				// Blocks on the async call because Parallel.ForEach runs a synchronous delegate.
				XmlNode fieldVersions = Pelvera.SharePoint.Core.ListManagement.ListsHelper.GetVersionCollectionAsync(lists, session.GetList().GetObjectId().ToString(), listUrl, fieldAttribute).GetAwaiter().GetResult();
				if (fieldVersions == null)
				{
					return;
				}

				int versionIndex = 0;
				foreach (XmlElement versionElement in versionNodes.ChildNodes)
				{
					try
					{
						if (versionElement.Attributes[StringTable.ReadText006()] != null)
						{
							versionIndex = AddVersionFieldAsync(versionElement, fieldVersions, column, fieldAttribute, versionIndex, batch).GetAwaiter().GetResult();
						}
					}
					catch (Exception ex)
					{
						DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText009(),
							StringTable.ReadText010(), session.GetList().ReadTitle(), column.GetDisplayName(), ex.Message);
					}

					// Runs for skipped versions and after errors too, so the index advances once
					// per version node.
					versionIndex++;
				}
			}
			catch (SoapException ex)
			{
				// SOAP faults also log the fault's detail XML when it is present.
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText009(),
					StringTable.ReadText011(), StringTable.ReadText012() + session.GetList().GetObjectId().ToString(), StringTable.ReadText013() + listUrl, column.GetDisplayName(),
					(ex.Detail != null ? ex.Detail.OuterXml : string.Empty), ex.Message);
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText009(),
					StringTable.ReadText011(), StringTable.ReadText012() + session.GetList().GetObjectId().ToString(), StringTable.ReadText013() + listUrl, column.GetDisplayName(), ex.Message);

				if (ex.InnerException != null)
				{
					var innerException = ex.InnerException;
					DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText009(),
					StringTable.ReadText011(), StringTable.ReadText012() + session.GetList().GetObjectId().ToString(), StringTable.ReadText013() + listUrl, column.GetDisplayName(),
					(innerException?.Message ?? StringTable.ReadText014()));
				}
			}
		}

		/// <summary>
		/// Adds the version-date record: ServerUrl is the ReadText003 name, FolderName holds the
		/// date text, and LocalPath holds the version attribute that BuildItemRecordsAsync matches
		/// against VersionMap.
		/// </summary>
		async Task AddDateFieldAsync(XmlElement versionElement, ExportBatch batch)
		{
			try
			{
				var createdDate = DateTime.MinValue;
				// An empty date leaves DateTime.MinValue. When TryParseDate fails, DateTime.Parse
				// is tried, and its exception is logged below, so this version gets no date
				// record.
				if (!string.IsNullOrEmpty(versionElement.Attributes[StringTable.ReadText003()].Value)
					&& !ExportTaskBase.TryParseDate(versionElement.Attributes[StringTable.ReadText003()].Value, timeZoneId, out createdDate, exportTask.LogId))
				{
					createdDate = DateTime.Parse(versionElement.Attributes[StringTable.ReadText003()].Value);
				}

				#region "-- Conversion FileModified Time To UTC Time --"
				// The web's own time zone comes first; when it is absent, the system zone whose
				// DisplayName equals the web's zone name, ignoring case, is used instead.
				TimeZoneInfo timeZone = await session.GetList().GetWeb().GetTimeZoneAsync();

				if (timeZone == null)
				{
					string timeZoneName = await session.GetList().GetWeb().GetTimeZoneName();
					System.Collections.ObjectModel.ReadOnlyCollection<TimeZoneInfo> systemTimeZones = TimeZoneInfo.GetSystemTimeZones();
					if (!string.IsNullOrWhiteSpace(timeZoneName))
					{
						timeZone = systemTimeZones.FirstOrDefault(zone => string.Equals(zone.DisplayName, timeZoneName, StringComparison.InvariantCultureIgnoreCase));
					}
				}

				var record = new ExportedFileInfo();
				record.ServerUrl = StringTable.ReadText003();

				// Without a zone, the parsed value is written unconverted.
				if (timeZone == null)
				{
					record.DisplayLabel = createdDate.ToString();
					record.FolderName = createdDate.ToString();
				}
				else
				{
					// createdDate is treated as UTC; ConvertTimeFromUtc throws for a value of Kind
					// Local, and the catch below logs it.
					var localDate = TimeZoneInfo.ConvertTimeFromUtc(createdDate, timeZone);

					// When custom formats exist, only FolderName is set and DisplayLabel stays
					// unset; a matching non-empty pattern is applied through DateTime.ToString.
					if (SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Count > 0)
					{
						Pelvera.SPListX.Exporting.Model.MetadataFormats dateFormat = MetadataResolver.FindCustomFormat(StringTable.ReadText416(), StringTable.ReadText003());
						if (dateFormat != null && !string.IsNullOrEmpty(dateFormat.customFormat))
						{
							record.FolderName = localDate.ToString(dateFormat.customFormat);
						}
						else
						{
							record.FolderName = localDate.ToString();
						}
					}
					else
					{
						record.DisplayLabel = localDate.ToString();
						record.FolderName = localDate.ToString();
					}
				}

				record.LocalPath = versionElement.Attributes[StringTable.ReadText006()].Value;

				batch.Items.Add(record);
				timeZone = null;
				#endregion
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt6500Len64(),
					session.GetObjectId(), ex.Message, ex.StackTrace);
			}
		}

		/// <summary>
		/// Builds one record for fieldKey at this version. A value is resolved only when the field
		/// entry at versionIndex has the same date, to the second, and carries fieldAttribute. The
		/// index is lowered by one on a mismatched, unparsable or missing date. The record is
		/// always added, with FolderName unset when no value matched.
		/// </summary>
		async Task<int> AddVersionFieldAsync(XmlElement versionElement, XmlNode versionNodes, FieldKey fieldKey, string fieldAttribute, int versionIndex, ExportBatch batch)
		{
			try
			{
				var record = new ExportedFileInfo();

				record.ServerUrl = fieldKey.GetInternalName();

				if (versionElement.Attributes[StringTable.ReadText003()] != null)
				{
					record.DisplayLabel = versionElement.Attributes[StringTable.ReadText003()].Value;
				}

				if (versionElement.Attributes[StringTable.ReadText006()] != null)
				{
					record.LocalPath = versionElement.Attributes[StringTable.ReadText006()].Value;
				}

				if (versionNodes.ChildNodes.Count > 0)
				{
					// The XmlNodeList indexer returns null past the end, so after the field
					// entries run out, records are added without a value.
					XmlNode fieldVersion = versionNodes.ChildNodes[versionIndex];

					if(fieldVersion != null)
					{
						if(fieldVersion.Attributes[StringTable.ReadText003()] != null)
						{
							var recordDate = DateTime.MinValue;
							var fieldDate = DateTime.MinValue;
							if(DateTime.TryParse(fieldVersion.Attributes[StringTable.ReadText003()].Value, out fieldDate) && DateTime.TryParse(record.DisplayLabel, out recordDate))
							{
								// Truncating both dates to whole seconds lets values that differ
								// only below one second still match.
								if (DateTime.Equals(Converters.VersionDateConverter.TruncateToSeconds(fieldDate), Converters.VersionDateConverter.TruncateToSeconds(recordDate)))
								{
									if (fieldVersion.Attributes[fieldAttribute] != null)
									{
										var timeZone = await session.GetList().GetWeb().GetTimeZoneAsync();

										#region "-- Conversion FileModified Time To UTC Time --"
										var timeZoneName = await session.GetList().GetWeb().GetTimeZoneName();

										// The resolver receives the raw attribute, timeZoneId, the
										// web's zone and zone name, and both lookup tables.
										record.FolderName = MetadataResolver.Create(fieldKey, fieldVersion.Attributes[fieldAttribute].Value, timeZoneId, timeZone,
											timeZoneName, exporter.IdByTitle, exporter.ItemsById, exportTask.LogId).Resolve();
										#endregion

										timeZone = null;
									}
								}
								else
								{
									versionIndex--;
								}
							}
							else
							{
								versionIndex--;
							}
						}
						else
						{
							versionIndex--;
						}
					}
				}

				batch.Items.Add(record);
				record = null;
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadText008(),
					session.GetObjectId(), ex.Message);
			}

			return versionIndex;
		}

		/// <summary>
		/// The temporary file sits in TempFolder and is named from a generated id, a string-table
		/// piece and the configured format. It is wrapped in a SpreadsheetWriter2 and an
		/// ExportSession for this item and its list. On failure the previous metadataWriter stays
		/// in place.
		/// </summary>
		void CreateMetadataWriter()
		{
			try
			{
				string metadataFile = System.IO.Path.Combine(SharePointListExporter.TempFolder, string.Concat(UniqueIdGenerator.GenerateUniqueId(), StringTable.ќ(), SharePointListExporter.TaskSettings.Metadata.MetadataFileFormat));

				this.spreadsheetWriter = new SpreadsheetWriter2(metadataFile);

				this.metadataWriter = ExportSession.OpenWriter(metadataFile, SharePointListExporter.TaskSettings.Metadata.MetadataFileFormat, spreadsheetWriter, exportTask.ItemName,
					exportTask.Item.GetList());
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(this.exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt34624Length64(),
					this.session.GetObjectId(), ex.Message);
			}
		}

		/// <summary>
		/// Final path = metadataPath + sanitized metadata name + the writer's extension. With
		/// appending on and an existing final file, that file is copied over the temporary path and
		/// the writer reopened for append; if the copy fails, the document is neither reopened nor
		/// created. Otherwise a new document is created.
		/// </summary>
		void OpenMetadataFile()
		{
			try
			{
				string itemName = this.exportTask.Context.MetadataFileNameOf(this.exportTask.ItemName);
				this.metadataFilePath = System.IO.Path.Combine(this.metadataPath, SharePointListExporter.SanitizeFileName(itemName)) + metadataWriter.FileExtension;

				if (SharePointListExporter.TaskSettings.Metadata.AppendMetadataFile && LongPathFile.FileExists(this.metadataFilePath))
				{
					if (LongPathFile.CopyFile(this.metadataFilePath, metadataWriter.WriterPath))
					{
						metadataWriter.ReopenForAppend();
					}
				}
				else
				{
					metadataWriter.CreateDocument();
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(this.exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt36050Length44(), this.session.GetObjectId(), ex.Message);
			}
		}

		/// <summary>
		/// Turns a raw cell into export text. Without custom formats it returns ValueText. With
		/// them, the field's type picks a branch by comparison with string-table names, DateTime
		/// and MultiChoice kinds, or falls back to a generic resolver. Each branch uses ValueText
		/// when no non-empty format matches. After an exception, result keeps its last value,
		/// starting from RawText.
		/// </summary>
		string FormatFieldValue(FieldKey field, FieldCellValue cellValue)
		{
			string result = cellValue.RawText;
			string valueText = cellValue.ValueText;

			try
			{
				if (SharePointListExporter.TaskSettings.Metadata.MetadataCustomFormats.Count > 0)
				{
					if (field.GetFieldTypeName() == StringTable.α())
					{
						Pelvera.SPListX.Exporting.Model.MetadataFormats titleFormat = MetadataResolver.FindCustomFormat(field.GetDisplayName(), field.GetFieldTypeName());
						if (titleFormat != null && !string.IsNullOrEmpty(titleFormat.customFormat))
						{
							// The title is matched against IdByTitle keys ignoring case, and the
							// pair found supplies both the key and the id passed to
							// FormatSingleUser.
							var titleEntry = exporter.IdByTitle.FirstOrDefault(entry => entry.Key.Equals(valueText, StringComparison.InvariantCultureIgnoreCase));
							result = PageTitleMetadata.FormatSingleUser(titleEntry.Key, titleEntry.Value.ToString(), titleFormat.customFormat, exporter.ItemsById);
						}
						else
						{
							result = valueText;
						}
					}
					else if (string.Equals(field.GetInternalName(), StringTable.DecodeAt33358Len38(), StringComparison.InvariantCultureIgnoreCase)
						|| string.Equals(field.GetInternalName(), StringTable.DecodeAt32464Len36(), StringComparison.InvariantCultureIgnoreCase)
						|| field.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.DateTime)
					{
						Pelvera.SPListX.Exporting.Model.MetadataFormats dateFormat = MetadataResolver.FindCustomFormat(field.GetDisplayName(), field.GetFieldTypeName());
						if (dateFormat != null && !string.IsNullOrEmpty(dateFormat.customFormat))
						{
							DateTime dateValue = DateTime.MinValue;
							// The date is parsed from RawText, the starting value of result, not
							// from ValueText.
							if (!ExportTaskBase.TryParseDate(result, timeZoneId, out dateValue, exportTask.LogId))
							{
								dateValue = DateTime.Parse(result);
							}
							result = dateValue.ToString(dateFormat.customFormat);
						}
						else
						{
							result = valueText;
						}
					}
					else if (field.GetFieldTypeName() == StringTable.DecodeAt88Len18())
					{
						try
						{
							Pelvera.SPListX.Exporting.Model.MetadataFormats lookupFormat = MetadataResolver.FindCustomFormat(field.GetDisplayName(), field.GetFieldTypeName());
							if (lookupFormat != null && !string.IsNullOrEmpty(lookupFormat.customFormat))
							{
								// Each split value is formatted and joined with the string-table
								// separator; trailing ';' characters are then trimmed. An
								// exception here is logged locally, and result keeps RawText.
								string[] values = MetadataResolver.SplitValues(valueText);
								string formattedValue = string.Empty;
								string combinedValue = string.Empty;
								foreach (string value in values)
								{
									var titleEntry = exporter.IdByTitle.FirstOrDefault(entry => entry.Key.Equals(value, StringComparison.InvariantCultureIgnoreCase));
									formattedValue = PageTitleMetadata.FormatSingleUser(titleEntry.Key, titleEntry.Value.ToString(), lookupFormat.customFormat, exporter.ItemsById);
									combinedValue = string.Concat(combinedValue, formattedValue, StringTable.DecodeAt8610Len2());
								}
								result = combinedValue.TrimEnd(';');
							}
							else
							{
								result = valueText;
							}
						}
						catch (Exception ex)
						{
							DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt31680Length48(),
								session.GetObjectId(), ex.Message);
						}
					}
					else if (field.GetFieldTypeName() == StringTable.DecodeAt19694Len24())
					{
						// For this type the value is replaced by the session's related items and
						// resolved through TermPathMetadata, whatever custom format exists.
						result = session.GetRelatedItems();
						TermPathMetadata termPath = new TermPathMetadata(field, result, exportTask.LogId);
						result = termPath.Resolve();
					}
					else if (field.GetTypeKind() == Microsoft.SharePoint.Client.FieldType.MultiChoice)
					{
						Pelvera.SPListX.Exporting.Model.MetadataFormats choiceFormat = MetadataResolver.FindCustomFormat(field.GetDisplayName(), field.GetFieldTypeName());
						if (choiceFormat != null && !string.IsNullOrEmpty(choiceFormat.customFormat))
						{
							// Choices are split on commas and trimmed. choiceIndex is the 1-based
							// position in the field's choices, or 0 when not found. Each pass puts
							// the new choice before the earlier result, so "A, B" comes out with
							// B's entry first.
							string[] choices = valueText.Split(',');
							if (choices != null && choices.Count() > 0)
							{
								result = string.Empty;
								foreach (string choice in choices)
								{
									string trimmedChoice = choice.Trim();
									int choiceIndex = field.GetChoices().IndexOf(trimmedChoice) + 1;
									result = string.Concat(IndexMetadata.ReplaceTokens(trimmedChoice, choiceIndex.ToString(), choiceFormat.customFormat), StringTable.DecodeAt8610Len2(), result, StringTable.DecodeAt8610Len2());
									result = result.TrimEnd(';');
								}
							}
							else
							{
								result = valueText;
							}
						}
						else
						{
							result = valueText;
						}
					}
					else
					{
						// Generic fields use a resolver built with no time zone and no lookup
						// tables.
						MetadataResolver resolver = MetadataResolver.Create(field, result, timeZoneId, null, string.Empty, null, null, exportTask.LogId);
						Pelvera.SPListX.Exporting.Model.MetadataFormats customFormat = MetadataResolver.FindCustomFormat(field.GetDisplayName(), field.GetFieldTypeName());
						if (customFormat != null && !string.IsNullOrEmpty(customFormat.customFormat))
						{
							result = resolver.ResolveWithFormat(customFormat);
						}
						else
						{
							result = valueText;
						}
					}
				}
				else
				{
					result = valueText;
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt30064Length28(),
					session.GetObjectId(), ex.Message);
			}

			return result;
		}

		/// <summary>
		/// Creates the final folder registered for the writer's temporary path, completes and saves
		/// the writer, deletes any existing final file, then moves the temporary file to the final
		/// path. If the delete reports an error, the move is skipped and the message logged after
		/// the try. A missing FinalMetadataFolders entry makes the indexer throw, which is logged.
		/// </summary>
		internal void FinalizeExport()
		{
			string moveError = string.Empty;
			try
			{
				#region " -- Produce Metadata File -- "
				
				LongPathFile2.CreateDirectory(settings.FinalMetadataFolders[metadataWriter.WriterPath]);
				this.metadataWriter?.FinishWriting();
				this.spreadsheetWriter?.Save2();

				if (LongPathFile.FileExists(this.metadataFilePath))
				{
					LongPathFile.TryDeleteFile(this.metadataFilePath, out moveError);
				}

				// moveError first holds the delete error, then the move error.
				if (string.IsNullOrWhiteSpace(moveError))
				{
					DiagnosticLogger.GetActiveLogWriter().WriteLine(Guid.Empty, StringTable.ReadText007(), StringTable.ReadTextAt26922Length74(),
						StringTable.ReadTextAt28074Length40(), this.metadataWriter.WriterPath, this.metadataFilePath);

					if (LongPathFile.TryMoveFile(this.metadataWriter.WriterPath.Trim(), this.metadataFilePath.Trim(), out moveError) == true)
					{
						DiagnosticLogger.GetActiveLogWriter().WriteLine(Guid.Empty, StringTable.ReadText007(), StringTable.ReadTextAt26922Length74(),
							StringTable.ReadTextAt28074Length40(), this.metadataWriter.WriterPath, this.metadataFilePath, StringTable.р());
					}
				}
				#endregion
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(this.exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt26922Length74(), this.session.GetObjectId(), ex.Message);
			}

			if (!string.IsNullOrWhiteSpace(moveError))
				DiagnosticLogger.GetActiveLogWriter().WriteError(this.exportTask.LogId, StringTable.ReadText007(), StringTable.ReadTextAt26922Length74(), this.session.GetObjectId(), moveError);

		}

		internal ExportSession MetadataWriter { get { return this.metadataWriter; } }
		/// <summary>
		/// True once BuildItemRecordsAsync has set the task's HasChanges flag.
		/// </summary>
		internal bool ExportCompleted { get { return this.exportTask.HasChanges; } }

		/// <summary>
		/// Returns an empty map when reading fails, so ExportItemsAsync still sends a row.
		/// </summary>
		async Task<Dictionary<FieldKey, FieldCellValue>> LoadFieldDefinitionsAsync()
		{
			try
			{
				return await session.ReadFieldValuesAsync(exporter.MetadataColumnItems);
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt34344Len36(),
					ex.Message);
			}

			return new Dictionary<FieldKey, FieldCellValue>();
		}
		/// <summary>
		/// Builds a single record for the item's current values: folder columns from the decoded
		/// sourceUrl, destination columns, sharing links, permission columns, then every formatted
		/// field. The ReadText299 field is held back and written last, along with the name of the
		/// matching content type. With CreateMetadataForEachFile a fresh writer is opened before
		/// the row is counted and sent.
		/// </summary>
		private async Task ProcessFieldMapAsync(Dictionary<FieldKey, FieldCellValue> fieldMap)
		{
			try
			{
				var records = new Dictionary<string, Dictionary<string, string>>();
				var fields = new Dictionary<string, string>();

				#region Adding Extra Column
				var parentFolder = string.Empty;
				var folderPath = string.Empty;

				if (!string.IsNullOrEmpty(this.sourceUrl))
				{
					string decodedFolderPath = System.Web.HttpUtility.UrlDecode(sourceUrl);
					// A decoded URL with no '/' makes Substring throw; the outer catch logs it and
					// no record is sent. For "/sites/a/Docs/x.docx" the parent is "/sites/a/Docs".
					var parentPath = decodedFolderPath.Substring(0, decodedFolderPath.LastIndexOf('/'));
					parentFolder = parentPath;
					folderPath = decodedFolderPath;
				}

				fields.Add(StringTable.ReadText352(), parentFolder);
				fields.Add(StringTable.Π(), folderPath);
				fields.Add(StringTable.Σ(), this.destination);
				// Here ReadText358 carries the destination, whereas BuildItemRecordsAsync leaves
				// it empty.
				fields.Add(StringTable.ReadText358(), this.destination);

				if (this.version.GetObjectVersion() == Pelvera.SharePoint.Core.SPVersionFamily.SPO)
				{
					siteProperties = this.session.GetSharingLinks();
					fields.Add(StringTable.ReadText353(), (this.siteProperties.ContainsKey(StringTable.DecodeAt20972Len12()) ? this.siteProperties[StringTable.DecodeAt20972Len12()] : ""));
					fields.Add(StringTable.ReadText354(), (this.siteProperties.ContainsKey(StringTable.DecodeAt19894Len32()) ? this.siteProperties[StringTable.DecodeAt19894Len32()] : ""));
					fields.Add(StringTable.ReadText355(), (this.siteProperties.ContainsKey(StringTable.DecodeAt18120Len32()) ? this.siteProperties[StringTable.DecodeAt18120Len32()] : ""));
					fields.Add(StringTable.ReadText356(), (this.siteProperties.ContainsKey(StringTable.DecodeAt16644Len26()) ? this.siteProperties[StringTable.DecodeAt16644Len26()] : ""));
					fields.Add(StringTable.ReadText357(), (this.siteProperties.ContainsKey(StringTable.DecodeAt1414Len26()) ? this.siteProperties[StringTable.DecodeAt1414Len26()] : ""));
				}
				#endregion

				#region Add Security Column

				if (SharePointListExporter.TaskSettings.PermissionOptions.ExportPermission)
				{
					#region Add Inherit
					if (SharePointListExporter.TaskSettings.PermissionOptions.ExportItemPermissions)
					{
						// Fetched fresh on each call and cleared after use, unlike the version
						// path.
						this.permissionDescription = await new PermissionSource(this.session, this.jobKey).GetDescriptionAsync();
						fields.Add(StringTable.Ρ(), this.permissionDescription);
						this.permissionDescription = null;

						if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
						{
							string inheritedProperty = string.Empty;

							if (this.version.GetObjectVersion() > Pelvera.SharePoint.Core.SPVersionFamily.WSS2013)
							{
								inheritedProperty = (await this.session.HasUniquePermissionsAsync()) ? StringTable.Τ() : StringTable.Υ();
							}
							
							fields.Add(StringTable.Φ(), inheritedProperty);
						}
					}
					#endregion
				}
				#endregion

				string permissionName = string.Empty;

				foreach (var fieldEntry in fieldMap)
				{
					try
					{
						// A field whose internal name repeats a column already added makes Add
						// throw, and only that field is logged and skipped.
						if (this.settings.csg)
						{
							// This field's value is kept aside and used as a content type id
							// below.
							if (string.Equals(StringTable.ReadText299(), fieldEntry.Key.GetInternalName(), StringComparison.InvariantCultureIgnoreCase))
							{
								permissionName = fieldEntry.Value.ValueText;
								continue;
							}

							var formattedValue = FormatFieldValue(fieldEntry.Key, fieldEntry.Value);
							fields.Add(fieldEntry.Key.GetInternalName(), formattedValue);
						}
					}
					catch (Exception ex)
					{
						DiagnosticLogger.GetActiveLogWriter().WriteError(exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt34838Len24(), session.GetList().ReadTitle(), fieldEntry.Key.GetInternalName(), session.GetObjectId(),
							ex.Message);
					}
				}

				var contentItems = await session.GetList().GetContentTypes();

				if (!string.IsNullOrEmpty(permissionName))
				{
					fields[StringTable.ReadText299()] = permissionName;
				}

				// Matches the content type id ignoring case; FirstOrDefault stores null when
				// nothing matches.
				if (!string.IsNullOrEmpty(permissionName))
					fields[StringTable.DecodeAt5230Len22()] = contentItems.Where(contentItem => contentItem.GetObjectId().Equals(permissionName, StringComparison.InvariantCultureIgnoreCase)).Select(contentItem => contentItem.GetItemName()).FirstOrDefault();

				records.Add(StringTable.Χ(), fields);

				// Repeats the InitializeExportAsync setup without resolving the folder, so
				// metadataPath from an earlier call is reused.
				if (SharePointListExporter.TaskSettings.Metadata.CreateMetadataForEachFile)
				{


					CreateMetadataWriter();

					this.OpenMetadataFile();

					this.metadataWriter.StartSheet();

					this.metadataWriter.WriteHeaderRow(this.exporter.ColumnInternalNamesList);

					this.settings.FinalMetadataFolders.TryAdd(metadataWriter.WriterPath, this.metadataPath);
				}


				// The row is counted before sending, so a failed SendAsync is logged after the
				// count has already gone up.
				Interlocked.Increment(ref exporter.ItemDataRecord.RowCount);
				await exporter.MetadataInputQueue.SendAsync(new Tuple<Dictionary<string, Dictionary<string, string>>, ItemExporter>(records, this)).ConfigureAwait(false);

				#region Nullify Object
				fields = null;
				#endregion
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(this.exportTask.LogId, StringTable.ReadText007(), StringTable.DecodeAt34838Len24(), this.session.GetObjectId(),
					ex.Message);
			}
		}
	}
}
