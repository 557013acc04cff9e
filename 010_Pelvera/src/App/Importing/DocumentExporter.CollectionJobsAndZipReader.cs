/*
 * Helpers and nested types used by DocumentExporter while it collects and exports content. The two
 * collection jobs are handed to a request manager, which calls OnPrepareCollect and then OnCollect
 * once per returned list item. Each call creates a content file or content item and passes it to
 * the exporter's ProcessEntry. Both jobs write progress and the most recent error code, message
 * and details onto the shared exporter. OleDocumentAccessor gives DSOFile-style read-only document
 * properties: Open must run first, and it fills summary and custom properties by reading the core,
 * extended and custom XML parts of a zip package through ZipPackageReader.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Xml;
using DSOFile;
using CallbackContracts;
using Export.Data;
using ImportModel;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace App.Importing
{
	public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
	{
		/// <summary>
		/// Maps a display string to a traversal option by comparing it, case-sensitively, with the
		/// texts from ImportMessages in turn. A null string or one that matches none of them falls
		/// through to AllFilesAndFolders.
		/// </summary>
		private FolderTraversalOption ParseTraversalOption(string value)
		{
			string text = value;
			FolderTraversalOption folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
			if (text != null)
			{
				if (text == ImportMessages.AllFilesAndFoldersText())
				{
					folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
				}
				else if (text == ImportMessages.FilesOnlyText())
				{
					folderTraversalOption = FolderTraversalOption.FilesOnly;
				}
				else if (text == ImportMessages.FoldersOnlyText())
				{
					folderTraversalOption = FolderTraversalOption.FoldersOnly;
				}
				else if (text == ImportMessages.TopLevelFilesOnlyText())
				{
					folderTraversalOption = FolderTraversalOption.TopLevelFilesOnly;
				}
				else if (text == ImportMessages.NoFilesOrFoldersText())
				{
					folderTraversalOption = FolderTraversalOption.None;
				}
			}
			return folderTraversalOption;
		}

		/// <summary>
		/// Maps a stored index to a traversal option. The order is not the same as the string
		/// overload: 2 is TopLevelFilesOnly and 3 is FoldersOnly. Any value outside 0 to 4, such as
		/// -1 or 7, leaves the default AllFilesAndFolders.
		/// </summary>
		private FolderTraversalOption ParseTraversalOption(int value)
		{
			FolderTraversalOption folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
			int num = value;
			switch (num)
			{
				case 0:
					folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
					break;
				case 1:
					folderTraversalOption = FolderTraversalOption.FilesOnly;
					break;
				case 2:
					folderTraversalOption = FolderTraversalOption.TopLevelFilesOnly;
					break;
				case 3:
					folderTraversalOption = FolderTraversalOption.FoldersOnly;
					break;
				case 4:
					folderTraversalOption = FolderTraversalOption.None;
					break;
			}
			return folderTraversalOption;
		}

		/// <summary>
		/// FileInfo.Length throws FileNotFoundException when the path does not exist or names a
		/// directory, so callers need an existing file. The other length getters below behave the
		/// same way.
		/// </summary>
		private static long GetSourceFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetTargetFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetStagedFileLength(FileInfo file)
		{
			return file.Length;
		}

		/// <summary>
		/// Passes only when IsActive compares equal to a boxed true and Name is non-empty. A null
		/// or false IsActive fails, whatever the name is.
		/// </summary>
		private static bool IsActiveNamedField(FieldDefinition fieldDetail)
		{
			return object.Equals(fieldDetail.IsActive, true) && !string.IsNullOrEmpty(fieldDetail.Name);
		}

		private static bool HasFieldName(FieldDefinition fieldDetails)
		{
			return !string.IsNullOrEmpty(fieldDetails.Name);
		}

		private static bool HasFieldTitle(FieldDefinition fieldDetails)
		{
			return !string.IsNullOrEmpty(fieldDetails.Name);
		}

		/// <summary>
		/// Checks InternalName, not Name, so a field can pass this test and still fail
		/// HasFieldName.
		/// </summary>
		private static bool HasFieldInternalName(FieldDefinition fieldDetails)
		{
			return !string.IsNullOrEmpty(fieldDetails.InternalName);
		}

		/// <summary>
		/// Only the forward slash matches, so a backslash in a file-system path returns false.
		/// </summary>
		private static bool IsSlashChar(char slash)
		{
			return object.Equals(slash, '/');
		}

		private static bool IsUrlSeparator(char slash)
		{
			return object.Equals(slash, '/');
		}

		private static long GetDocumentFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetAttachmentFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetPackageFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetContentFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetMetadataFileLength(FileInfo file)
		{
			return file.Length;
		}

		private static long GetThumbnailFileLength(FileInfo file)
		{
			return file.Length;
		}

		/// <summary>
		/// Returns the same column instance it was given, unchanged.
		/// </summary>
		private static DataColumn ToMetadataColumn(DataColumn metadataColumn)
		{
			return metadataColumn;
		}

		private partial class FileCollectionJob : ICollectItem, IFolderCollect, ICollectNotify, ICollectOptions, ICollectResult
		{
			/// <summary>
			/// Copies the list URL, relative path and library Guid from fieldDetails, and takes the
			/// connection and service provider from the exporter. collectedTargetFilesCount records
			/// the exporter's progress value at the time the job is built. The view fields depend
			/// on the server's version family: the 2007 family gets the legacy field set and any
			/// other family gets the file field set.
			/// </summary>
			internal FileCollectionJob(DocumentExporter process, ContentItem fieldDetails, double totalCollectedFiles, Dictionary<string, object> mappingDataWithTotalItemCount, FolderOption library)
			{
				this.process = process;
				this.fieldDetails = fieldDetails;
				this.library = library;
				this.strListURL = fieldDetails.GetConnection().GetUrl();
				this.RelativePath = fieldDetails.GetRelativePath();
				this.listGuid = fieldDetails.GetLibrary().GetGuid();
				this.fileCountTobeCopied = totalCollectedFiles;
				this.collectedTargetFilesCount = this.process.ProgressValue;
				this.connection = this.process.TargetServiceProvider.GetConnection();
				this.TargetServiceProvider = this.process.TargetServiceProvider;
				this.mappingDataWithTotalItemCount = mappingDataWithTotalItemCount;
				this.viewQuery = new ViewQuery();
				if (this.connection.GetConfiguration().GetVersionFamily() == SPVersionFamily.MicroSoft2007)
				{
					this.viewQuery.SetViewFields(ImportMessages.LegacyViewFields());
				}
				else
				{
					this.viewQuery.SetViewFields(ImportMessages.FileViewFields());
				}
			}

			/// <summary>
			/// Only drops references and disposes nothing. The content files made in OnCollect are
			/// disposed there instead.
			/// </summary>
			~FileCollectionJob()
			{
				this.connection = null;
				this.TargetServiceProvider = null;
				this.viewQuery = null;
			}

			public bool CollectFolderOnly
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// Resets the first-item marker so the next OnCollect call starts progress from zero
			/// again. Without this, a reused job would keep the old maximum.
			/// </summary>
			public void OnPrepareCollect()
			{
				this.intIndex = 0;
			}

			public string RelativeUrl
			{
				get
				{
					return this.RelativePath;
				}
			}

			/// <summary>
			/// Returns Guid.Empty rather than a view id. The columns to fetch come from the
			/// ViewQuery built in the constructor.
			/// </summary>
			public Guid ViewGuid
			{
				get
				{
					return Guid.Empty;
				}
			}

			public ViewQuery ViewQuery
			{
				get
				{
					return this.viewQuery;
				}
			}

			public Guid ListGuid
			{
				get
				{
					return this.listGuid;
				}
			}

			public string Url
			{
				get
				{
					return this.strListURL;
				}
			}

			/// <summary>
			/// Runs once for each list item the request returns. The cast expects a ListItemResult,
			/// because CollectResultType asks for list items.
			/// </summary>
			public void OnCollect(ServerResult serverResult)
			{
				ListItemResult listItemResult = (ListItemResult)serverResult;
				bool flag = true;
				ContentFile contentFile = null;
				try
				{
					flag = true;
					// On the first item only, progress is reset and its maximum is set to the
					// server's total count. The post-increment then stores the old index as the
					// value. For example, with intIndex 0, num becomes 0, intIndex becomes 1 and
					// ProgressValue is set to 0, so later items skip this block.
					if (this.intIndex == 0)
					{
						this.process.ProgressValue = 0.0;
						this.process.ProgressMaximum = serverResult.GetTotalCount();
						DocumentExporter documentExporter = this.process;
						int num;
						this.intIndex = (num = this.intIndex) + 1;
						documentExporter.ProgressValue = num;
					}
					// When the exporter no longer allows importing, the item is skipped. Later
					// items keep arriving and are skipped the same way, because this job does not
					// cancel the request.
					if (!this.process.CanImportFiles)
					{
						return;
					}
					try
					{
						try
						{
							if (!listItemResult.IsFolder())
							{
								// A ContentFile is created only for non-folder rows. It is handed
								// to ProcessEntry only when IsImportable says so, and the file
								// count is truncated to int, so 12.7 becomes 12.
								contentFile = this.TargetServiceProvider.CreateContentFile(listItemResult.GetServerRelativeUrl(), listItemResult.GetFileName());
								if (contentFile.IsImportable())
								{
									this.process.ProcessEntry(contentFile, (int)this.fileCountTobeCopied, this.mappingDataWithTotalItemCount, "", this.library);
								}
							}
						}
						catch (Exception ex)
						{
							// A failure on one item is recorded on the exporter and overwrites any
							// earlier error. The flag then makes the finally block write a summary
							// line. Collection continues with the next item.
							flag = false;
							this.process.errorCode = -11;
							this.process.errorMessage = ImportMessages.FileCollectErrorText();
							this.process.errorDetails = ex.Message;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.CollectLogSource(), ImportMessages.FileCollectItemFailed(), ex.Message);
						}
					}
					finally
					{
						// Disposes the content file whether processing succeeded, failed or was
						// skipped as not importable.
						if (contentFile != null)
						{
							contentFile.Dispose();
							contentFile = null;
						}
						if (!flag)
						{
							this.process.WriteSummaryLine();
						}
					}
				}
				catch (Exception ex2)
				{
					// Catches failures outside the per-item block, such as in the progress setup,
					// and only logs them. No error code is set on the exporter for these.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.CollectLogSource(), ImportMessages.FileCollectFailed(), ex2.Message);
				}
			}

			public int CollectPriority
			{
				get
				{
					return this.priority;
				}
			}

			public void OnEndCollect(ListItemCollectState state)
			{
			}

			public RequestResultType CollectResultType
			{
				get
				{
					return RequestResultType.ListItems;
				}
			}

			public void OnIgnore(ServerResult result)
			{
			}

			public void OnNotify(NotificationEventType notificationEventType)
			{
			}
		}

		private partial class FolderCollectionJob : ICollectItem, IFolderCollect, ICollectNotify, ICollectOptions, ICollectResult
		{
			/// <summary>
			/// Built like FileCollectionJob, but the file count is an int and non-2007 servers get
			/// the folder view fields.
			/// </summary>
			internal FolderCollectionJob(DocumentExporter process, ContentItem fieldDetails, int totalCollectedFiles, Dictionary<string, object> mappingDataWithTotalItemCount, FolderOption library)
			{
				this.process = process;
				this.fieldDetails = fieldDetails;
				this.library = library;
				this.strListURL = fieldDetails.GetConnection().GetUrl();
				this.RelativePath = fieldDetails.GetRelativePath();
				this.listGuid = fieldDetails.GetLibrary().GetGuid();
				this.fileCountTobeCopied = totalCollectedFiles;
				this.collectedTargetFilesCount = this.process.ProgressValue;
				this.connection = this.process.TargetServiceProvider.GetConnection();
				this.TargetServiceProvider = this.process.TargetServiceProvider;
				this.mappingDataWithTotalItemCount = mappingDataWithTotalItemCount;
				this.viewQuery = new ViewQuery();
				if (this.connection.GetConfiguration().GetVersionFamily() == SPVersionFamily.MicroSoft2007)
				{
					this.viewQuery.SetViewFields(ImportMessages.LegacyViewFields());
				}
				else
				{
					this.viewQuery.SetViewFields(ImportMessages.FolderViewFields());
				}
			}

			/// <summary>
			/// Clears the exporter and field references as well as the connection objects. Nothing
			/// is disposed here.
			/// </summary>
			~FolderCollectionJob()
			{
				this.fieldDetails = null;
				this.connection = null;
				this.TargetServiceProvider = null;
				this.viewQuery = null;
				this.process = null;
			}

			public bool CollectFolderOnly
			{
				get
				{
					return true;
				}
			}

			public void OnPrepareCollect()
			{
				this.intIndex = 0;
			}

			public string RelativeUrl
			{
				get
				{
					return this.RelativePath;
				}
			}

			public Guid ViewGuid
			{
				get
				{
					return Guid.Empty;
				}
			}

			public ViewQuery ViewQuery
			{
				get
				{
					return this.viewQuery;
				}
			}

			public Guid ListGuid
			{
				get
				{
					return this.listGuid;
				}
			}

			public string Url
			{
				get
				{
					return this.strListURL;
				}
			}

			public int CollectPriority
			{
				get
				{
					return this.priority;
				}
			}

			/// <summary>
			/// Rows that are not folders are ignored before any progress setup. So the first-item
			/// reset happens on the first folder row, not on the first row returned.
			/// </summary>
			public void OnCollect(ServerResult serverResult)
			{
				bool flag = true;
				ListItemResult listItemResult = (ListItemResult)serverResult;
				if (listItemResult.IsFolder())
				{
					try
					{
						flag = true;
						ContentItem contentItem;
						// Uses the same first-call reset as the file job: the value ends at 0 and
						// intIndex at 1.
						if (this.intIndex == 0)
						{
							this.process.ProgressValue = 0.0;
							this.process.ProgressMaximum = serverResult.GetTotalCount();
							DocumentExporter documentExporter = this.process;
							int num;
							this.intIndex = (num = this.intIndex) + 1;
							documentExporter.ProgressValue = num;
						}
						// Unlike the file job, stopping also cancels the connection's pending
						// requests of type Other. That ends the collection instead of skipping
						// every remaining row.
						if (!this.process.CanImportFiles)
						{
							this.connection.RequestManager.Cancel(RequestType.Other);
							return;
						}
						contentItem = null;
						try
						{
							try
							{
								if (listItemResult.IsFolder())
								{
									contentItem = this.TargetServiceProvider.CreateContentItem(listItemResult.GetServerRelativeUrl(), listItemResult.GetFileName());
									// The short-circuit means ProcessEntry runs only for
									// importable folders. Progress goes up by one and is reported
									// only when ProcessEntry returns false. When it returns true,
									// no progress is added here.
									if (contentItem.IsImportable() && !this.process.ProcessEntry(contentItem, (int)this.fileCountTobeCopied, this.mappingDataWithTotalItemCount, "", this.library))
									{
										this.process.ProgressValue += 1.0;
										this.process.ReportProgress(this.process.statusText, (long)((int)this.fileCountTobeCopied), UIUpdateState.Updating);
									}
								}
							}
							catch (Exception ex)
							{
								// Records the folder failure on the exporter with its own error
								// code and message, replacing any earlier error, and marks the
								// item for a summary line.
								flag = false;
								this.process.errorCode = -12;
								this.process.errorMessage = ImportMessages.FolderCollectErrorText();
								this.process.errorDetails = ex.Message;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.CollectLogSource(), ImportMessages.FolderCollectItemFailed(), ex.Message);
							}
						}
						finally
						{
							// The content item is always disposed, and a summary line is written
							// only when the per-item block failed.
							if (contentItem != null)
							{
								contentItem.Dispose();
								contentItem = null;
							}
							if (!flag)
							{
								this.process.WriteSummaryLine();
							}
						}
					}
					catch (Exception ex2)
					{
						// Outer failures are logged under a separate folder log source and leave
						// the exporter's error fields untouched.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FolderCollectLogSource(), ImportMessages.FolderCollectFailed(), ex2.Message);
					}
				}
			}

			public void OnEndCollect(ListItemCollectState state)
			{
			}

			public RequestResultType CollectResultType
			{
				get
				{
					return RequestResultType.ListItems;
				}
			}

			public void OnIgnore(ServerResult result)
			{
			}

			public void OnNotify(NotificationEventType notificationEventType)
			{
			}
		}

		/// <summary>
		/// Pairs a name with the folder settings that go with it.
		/// </summary>
		internal class CacheEntry
		{
			internal string name;

			internal TaskPreparation.ContentMigrationHandler.FolderSettings settings;

			internal CacheEntry(string newFileAction, TaskPreparation.ContentMigrationHandler.FolderSettings fileSystem)
			{
				this.name = newFileAction;
				this.settings = fileSystem;
			}
		}

		/// <summary>
		/// Holds three versioning flags so two sources can be compared. Every constructor starts
		/// with all three flags false.
		/// </summary>
		private class VersioningSettings
		{
			private bool enableVersioning;

			private bool enableMinorVersions;

			private bool enableModeration;

			public VersioningSettings()
			{
				this.enableVersioning = false;
				this.enableMinorVersions = false;
				this.enableModeration = false;
			}

			/// <summary>
			/// A null identity leaves all flags false. If a getter throws, the exception is logged,
			/// the flags read before it keep their values and the rest stay false.
			/// </summary>
			public VersioningSettings(FileIdentity fileIdentity)
			{
				try
				{
					if (fileIdentity != null)
					{
						this.enableVersioning = fileIdentity.GetEnableVersioning();
						this.enableMinorVersions = fileIdentity.GetEnableMinorVersions();
						this.enableModeration = fileIdentity.GetEnableModeration();
					}
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.VersioningLogSource(), ImportMessages.VersioningFromIdentityFailed(), ex.Message);
				}
			}

			/// <summary>
			/// Reads the flags from a client object model List. A property that was not loaded on
			/// the client throws, and the exception is logged. Flags read before the failure are
			/// kept.
			/// </summary>
			public VersioningSettings(Microsoft.SharePoint.Client.List list)
			{
				try
				{
					if (list != null)
					{
						this.enableVersioning = list.EnableVersioning;
						this.enableMinorVersions = list.EnableMinorVersions;
						this.enableModeration = list.EnableModeration;
					}
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.VersioningLogSource(), ImportMessages.VersioningFromListFailed(), ex.Message);
				}
			}

			/// <summary>
			/// Returns true only when all three flags match.
			/// </summary>
			public bool IsSameVersioningAs(DocumentExporter.VersioningSettings other)
			{
				return this.enableVersioning == other.enableVersioning && this.enableMinorVersions == other.enableMinorVersions && this.enableModeration == other.enableModeration;
			}
		}

		/// <summary>
		/// Gives a read-only, DSOFile-compatible view of a zip-packaged document. Summary and
		/// custom property collections are created empty in the constructor and filled by
		/// ZipPackageReader during Open. Writing members either do nothing or only log.
		/// </summary>
		private class OleDocumentAccessor : _OleDocumentProperties
		{
			private BuiltInProperties summaryProperties;

			private CustomPropertyCollection customProperties;

			private ZipPackageReader reader;

			private bool isOleFileFormat;

			private string filePath;

			string _OleDocumentProperties.CLSID
			{
				get
				{
					return string.Empty;
				}
			}

			/// <summary>
			/// Closing only drops the reader. The property collections and file path stay, so
			/// values read earlier can still be used.
			/// </summary>
			void _OleDocumentProperties.Close(bool SaveBeforeClose)
			{
				try
				{
					this.reader = null;
				}
				catch (Exception)
				{
				}
			}

			CustomProperties _OleDocumentProperties.CustomProperties
			{
				get
				{
					return this.customProperties;
				}
			}

			object _OleDocumentProperties.Icon
			{
				get
				{
					return null;
				}
			}

			bool _OleDocumentProperties.IsDirty
			{
				get
				{
					return false;
				}
			}

			/// <summary>
			/// Becomes true only when the core or extended properties part was found and extracted.
			/// A file that is not a zip, or a zip without either part, reports false.
			/// </summary>
			bool _OleDocumentProperties.IsOleFile
			{
				get
				{
					return this.isOleFileFormat;
				}
			}

			bool _OleDocumentProperties.IsReadOnly
			{
				get
				{
					return true;
				}
			}

			string _OleDocumentProperties.Name
			{
				get
				{
					return this.filePath;
				}
			}

			/// <summary>
			/// Every read writes a not-supported entry to the error log and returns an empty
			/// string. Callers that poll this property will add a log line each time.
			/// </summary>
			string _OleDocumentProperties.OleDocumentFormat
			{
				get
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.OleDocumentLogSource(), ImportMessages.OleDocumentFormatNotSupported(), ImportMessages.OleDocumentNotSupportedDetail());
					return string.Empty;
				}
			}

			string _OleDocumentProperties.OleDocumentType
			{
				get
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.OleDocumentLogSource(), ImportMessages.OleDocumentTypeNotSupported(), ImportMessages.OleDocumentNotSupportedDetail());
					return string.Empty;
				}
			}

			/// <summary>
			/// The path must be stored before the reader is built, because ZipPackageReader copies
			/// filePath in its constructor. Any failure is logged, and the properties then stay
			/// empty or partly filled.
			/// </summary>
			void _OleDocumentProperties.Open(string sFileName, bool ReadOnly, dsoFileOpenOptions Options)
			{
				this.filePath = sFileName;
				try
				{
					this.reader = new ZipPackageReader(this);
					this.reader.ReadPackageParts();
				}
				catch (Exception ex)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.OleDocumentLogSource(), ImportMessages.OleDocumentOpenFailed(), ex.Message);
				}
			}

			/// <summary>
			/// Before Open, filePath is empty, and new FileInfo("") throws ArgumentException. This
			/// property therefore needs Open to have run with a valid path.
			/// </summary>
			string _OleDocumentProperties.Path
			{
				get
				{
					return new FileInfo(this.filePath).DirectoryName;
				}
			}

			string _OleDocumentProperties.ProgID
			{
				get
				{
					return string.Empty;
				}
			}

			/// <summary>
			/// Nothing is written. Save only records in the log that saving is not supported.
			/// </summary>
			void _OleDocumentProperties.Save()
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.OleDocumentLogSource(), ImportMessages.OleDocumentSaveNotSupported(), ImportMessages.OleDocumentNotSupportedDetail());
			}

			SummaryProperties _OleDocumentProperties.SummaryProperties
			{
				get
				{
					return this.summaryProperties;
				}
			}

			public OleDocumentAccessor()
			{
				this.summaryProperties = new BuiltInProperties();
				this.customProperties = new CustomPropertyCollection();
				this.filePath = string.Empty;
			}

			/// <summary>
			/// Reads the three property parts of a zip-packaged document into the owning accessor's
			/// collections. It writes straight into the accessor's private fields.
			/// </summary>
			private class ZipPackageReader
			{
				private string filePath;

				private DocumentExporter.OleDocumentAccessor document;

				internal ZipPackageReader(DocumentExporter.OleDocumentAccessor document)
				{
					this.filePath = string.Empty;
					this.document = document;
					this.filePath = this.document.filePath;
				}

				/// <summary>
				/// A path that is not a zip file does nothing and raises nothing. Each of the three
				/// parts is read in its own try block, so a broken core part does not stop the
				/// extended or custom parts from being read.
				/// </summary>
				internal void ReadPackageParts()
				{
					FileSystem.ZipFile zipFile = null;
					try
					{
						if (FileSystem.ZipFile.IsZipFile(this.filePath))
						{
							// The file stream stays open for every part extraction, and the using
							// block closes it once all three parts are done.
							using (FileStream fileStream = new FileStream(this.filePath, FileMode.Open, FileAccess.Read))
							{
								try
								{
									zipFile = FileSystem.ZipFile.ReadZipFile(fileStream);
									if (zipFile != null)
									{
										FileSystem.ZipEntry zipEntry = null;
										string entryFileName = ImportMessages.CorePropertiesPartName();
										string entryFileName2 = ImportMessages.ExtendedPropertiesPartName();
										string entryFileName3 = ImportMessages.CustomPropertiesPartName();
										try
										{
											try
											{
												// A part is looked up only when its entry name is
												// present, so a package without that part is skipped
												// without an error.
												if (zipFile.EntryFileNames.Contains(entryFileName))
												{
													zipEntry = zipFile[entryFileName];
													if (zipEntry != null)
													{
														using (MemoryStream memoryStream = new MemoryStream())
														{
															zipEntry.Extract(memoryStream);
															// Extract leaves the stream positioned at its end.
															// Rewinding to 0 lets the XML reader see the data;
															// without it, the parse would find no content.
															memoryStream.Position = 0L;
															// Finding the core part is enough to mark the file
															// as packaged. This is set before parsing, so it
															// stays true even when parsing fails.
															this.document.isOleFileFormat = true;
															this.ParseCoreProperties(memoryStream);
														}
														zipEntry = null;
													}
												}
											}
											catch (Exception ex)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ZipEntryReadFailed(), new object[]
												{
													ex.Message,
													this.filePath,
													entryFileName
												});
											}
										}
										finally
										{
											zipEntry = null;
										}
										try
										{
											try
											{
												if (zipFile.EntryFileNames.Contains(entryFileName2))
												{
													zipEntry = zipFile[entryFileName2];
													if (zipEntry != null)
													{
														MemoryStream memoryStream2 = new MemoryStream();
														try
														{
															zipEntry.Extract(memoryStream2);
															memoryStream2.Position = 0L;
															// Finding the extended part marks the file the same
															// way. The custom part below does not set this flag.
															this.document.isOleFileFormat = true;
															this.ParseExtendedProperties(memoryStream2);
														}
														finally
														{
															if (memoryStream2 != null)
															{
																((IDisposable)memoryStream2).Dispose();
															}
														}
														zipEntry = null;
													}
												}
											}
											catch (Exception ex2)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ZipEntryReadFailed(), new object[]
												{
													ex2.Message,
													this.filePath,
													entryFileName2
												});
											}
										}
										finally
										{
											zipEntry = null;
										}
										try
										{
											try
											{
												if (zipFile.EntryFileNames.Contains(entryFileName3))
												{
													zipEntry = zipFile[entryFileName3];
													if (zipEntry != null)
													{
														MemoryStream memoryStream3 = new MemoryStream();
														try
														{
															zipEntry.Extract(memoryStream3);
															memoryStream3.Position = 0L;
															// Custom properties are parsed without touching
															// isOleFileFormat. A package holding only this part
															// still reports false.
															this.ParseCustomProperties(memoryStream3);
														}
														finally
														{
															if (memoryStream3 != null)
															{
																((IDisposable)memoryStream3).Dispose();
															}
														}
														zipEntry = null;
													}
												}
											}
											catch (Exception ex3)
											{
												ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ZipEntryReadFailed(), new object[]
												{
													ex3.Message,
													this.filePath,
													entryFileName3
												});
											}
										}
										finally
										{
											zipEntry = null;
										}
									}
								}
								catch (Exception ex4)
								{
									// Catches failures in reading the archive itself and logs them
									// with the path but no entry name.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ZipEntryReadFailed(), new object[]
									{
										ex4.Message,
										this.filePath
									});
								}
							}
						}
					}
					catch (Exception ex5)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ZipEntryReadFailed(), ex5.Message);
					}
				}

				/// <summary>
				/// Scans every node and matches its name against a lookup of known element names. A
				/// match reads the element's text into the matching summary property.
				/// </summary>
				private void ParseCoreProperties(Stream stream)
				{
					try
					{
						// XmlResolver is set to null so the reader does not fetch any external DTD
						// or entity the part refers to.
						using (XmlTextReader xmlTextReader = new XmlTextReader(stream))
						{
							xmlTextReader.XmlResolver = null;
							BuiltInProperties properties = this.document.summaryProperties;
							while (xmlTextReader.Read())
							{
								string text;
								if ((text = xmlTextReader.Name) != null)
								{
									// The name-to-index table is built once, the first time any
									// node is read, and then shared through LookupCache. A
									// duplicate element name in ImportMessages would make Add
									// throw here, and the whole part would be skipped by the catch
									// below.
									if (LookupCache.CorePropertyIndex == null)
									{
										Dictionary<string, int> dictionary = new Dictionary<string, int>(19);
										dictionary.Add(ImportMessages.TitleElement(), 0);
										dictionary.Add(ImportMessages.SubjectElement(), 1);
										dictionary.Add(ImportMessages.CharacterCountElement(), 2);
										dictionary.Add(ImportMessages.PageCountElement(), 3);
										dictionary.Add(ImportMessages.ParagraphCountElement(), 4);
										dictionary.Add(ImportMessages.LineCountElement(), 5);
										dictionary.Add(ImportMessages.CellCountElement(), 6);
										dictionary.Add(ImportMessages.WordCountElement(), 7);
										dictionary.Add(ImportMessages.SlideCountElement(), 8);
										dictionary.Add(ImportMessages.AuthorElement(), 9);
										dictionary.Add(ImportMessages.EditTimeElement(), 10);
										dictionary.Add(ImportMessages.KeywordsElement(), 11);
										dictionary.Add(ImportMessages.HiddenSlidesElement(), 12);
										dictionary.Add(ImportMessages.ManagerElement(), 13);
										dictionary.Add(ImportMessages.NoteCountElement(), 14);
										dictionary.Add(ImportMessages.MultimediaClipCountElement(), 15);
										dictionary.Add(ImportMessages.PresentationTargetCountElement(), 16);
										dictionary.Add(ImportMessages.HyperLinkBaseElement(), 17);
										dictionary.Add(ImportMessages.CommentsElement(), 18);
										LookupCache.CorePropertyIndex = dictionary;
									}
									int num;
									if (LookupCache.CorePropertyIndex.TryGetValue(text, out num))
									{
										switch (num)
										{
											case 0:
												properties.Title = xmlTextReader.ReadString();
												continue;
											case 1:
												properties.Subject = xmlTextReader.ReadString();
												continue;
											case 2:
												// TryParse writes 0 into the field when the text is
												// not a number. So a non-numeric value, such as
												// "12a", replaces an earlier count with 0. The other
												// numeric cases work the same way.
												int.TryParse(xmlTextReader.ReadString(), out properties.CharacterCount);
												continue;
											case 3:
												int.TryParse(xmlTextReader.ReadString(), out properties.PageCount);
												continue;
											case 4:
												int.TryParse(xmlTextReader.ReadString(), out properties.ParagraphCount);
												continue;
											case 5:
												int.TryParse(xmlTextReader.ReadString(), out properties.LineCount);
												continue;
											case 6:
												int.TryParse(xmlTextReader.ReadString(), out properties.CellCount);
												continue;
											case 7:
												int.TryParse(xmlTextReader.ReadString(), out properties.WordCount);
												continue;
											case 8:
												int.TryParse(xmlTextReader.ReadString(), out properties.SlideCount);
												continue;
											case 9:
												properties.Author = xmlTextReader.ReadString();
												continue;
											case 10:
												int.TryParse(xmlTextReader.ReadString(), out properties.EditTime);
												continue;
											case 11:
												properties.Keywords = xmlTextReader.ReadString();
												continue;
											case 12:
												// bool.TryParse accepts only "True" or "False",
												// ignoring case. Any other text, such as "1", sets
												// HiddenSlides to false.
												bool.TryParse(xmlTextReader.ReadString(), out properties.HiddenSlides);
												continue;
											case 13:
												properties.Manager = xmlTextReader.ReadString();
												continue;
											case 14:
												int.TryParse(xmlTextReader.ReadString(), out properties.NoteCount);
												continue;
											case 15:
												int.TryParse(xmlTextReader.ReadString(), out properties.MultimediaClipCount);
												continue;
											case 16:
												int.TryParse(xmlTextReader.ReadString(), out properties.PresentationTargetCount);
												continue;
											case 17:
												int.TryParse(xmlTextReader.ReadString(), out properties.HyperLinkBaseURL);
												continue;
											// Case 18 leaves the switch instead of continuing, so
											// the Comments assignment after it runs only for this
											// element.
											case 18:
												break;
											default:
												continue;
										}
										properties.Comments = xmlTextReader.ReadString();
									}
								}
							}
						}
					}
					catch (Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.CorePropertiesReadFailed(), ex.Message);
					}
				}

				/// <summary>
				/// Fills the remaining summary properties from the extended part by the same
				/// name-lookup method. Three elements are parsed as dates, and the rest are copied
				/// as raw strings.
				/// </summary>
				private void ParseExtendedProperties(Stream stream)
				{
					try
					{
						using (XmlTextReader xmlTextReader = new XmlTextReader(stream))
						{
							xmlTextReader.XmlResolver = null;
							BuiltInProperties properties = this.document.summaryProperties;
							DateTime t = DateTime.UtcNow;
							while (xmlTextReader.Read())
							{
								string text;
								if ((text = xmlTextReader.Name) != null)
								{
									// Built and cached once, like the core table, with eleven
									// entries.
									if (LookupCache.ExtendedPropertyIndex == null)
									{
										Dictionary<string, int> dictionary = new Dictionary<string, int>(11);
										dictionary.Add(ImportMessages.TemplateElement(), 0);
										dictionary.Add(ImportMessages.LastAuthorElement(), 1);
										dictionary.Add(ImportMessages.RevNumberElement(), 2);
										dictionary.Add(ImportMessages.RevisedElement(), 3);
										dictionary.Add(ImportMessages.LastPrintedElement(), 4);
										dictionary.Add(ImportMessages.CreatedElement(), 5);
										dictionary.Add(ImportMessages.VersionElement(), 6);
										dictionary.Add(ImportMessages.DateCreatedElement(), 7);
										dictionary.Add(ImportMessages.LastSaveElement(), 8);
										dictionary.Add(ImportMessages.DateLastPrintedElement(), 9);
										dictionary.Add(ImportMessages.AppNameElement(), 10);
										LookupCache.ExtendedPropertyIndex = dictionary;
									}
									int num;
									if (LookupCache.ExtendedPropertyIndex.TryGetValue(text, out num))
									{
										switch (num)
										{
											case 0:
												properties.Template = xmlTextReader.ReadString();
												continue;
											case 1:
												properties.LastAuthor = xmlTextReader.ReadString();
												continue;
											case 2:
												properties.RevNumber = xmlTextReader.ReadString();
												continue;
											case 3:
												properties.Revised = xmlTextReader.ReadString();
												continue;
											case 4:
												properties.LastPrinted = xmlTextReader.ReadString();
												continue;
											case 5:
												properties.Created = xmlTextReader.ReadString();
												continue;
											case 6:
												properties.Version = xmlTextReader.ReadString();
												continue;
											case 7:
												// The text is read as UTC, both when it has no
												// offset and when it has an explicit offset. A value
												// that cannot be parsed falls back to the current
												// UTC time. The result is then converted to local
												// time, so a failed parse shows as "now" rather than
												// an empty date.
												if (!DateTime.TryParse(xmlTextReader.ReadString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out t))
												{
													t = DateTime.UtcNow;
												}
												properties.DateCreated = t.ToLocalTime();
												continue;
											case 8:
												if (!DateTime.TryParse(xmlTextReader.ReadString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out t))
												{
													t = DateTime.UtcNow;
												}
												properties.LastSave = t.ToLocalTime();
												continue;
											case 9:
												if (!DateTime.TryParse(xmlTextReader.ReadString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out t))
												{
													t = DateTime.UtcNow;
												}
												properties.DateLastPrinted = t.ToLocalTime();
												continue;
											// Case 10 breaks out of the switch so that only this
											// element sets AppName.
											case 10:
												break;
											default:
												continue;
										}
										properties.AppName = xmlTextReader.ReadString();
									}
								}
							}
						}
					}
					catch (Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.ExtendedPropertiesReadFailed(), ex.Message);
					}
				}

				/// <summary>
				/// Loads the whole custom part into a DOM and binds a prefix to the namespace named
				/// by an attribute on the root element. It then adds one custom property for each
				/// node the XPath selects.
				/// </summary>
				private void ParseCustomProperties(Stream stream)
				{
					if (stream != null)
					{
						CustomPropertyCollection customProperties = this.document.customProperties;
						try
						{
							using (XmlTextReader xmlTextReader = new XmlTextReader(stream))
							{
								xmlTextReader.XmlResolver = null;
								XmlDocument xmlDocument = null;
								XmlNamespaceManager xmlNamespaceManager = null;
								try
								{
									xmlDocument = new XmlDocument();
									xmlDocument.Load(xmlTextReader);
									// The namespace manager shares the reader's name table, so the
									// prefix and its namespace are compared against the same
									// atomized names the document uses.
									xmlNamespaceManager = new XmlNamespaceManager(xmlTextReader.NameTable);
									// If the root element lacks the namespace attribute, the
									// indexer returns null and .Value throws. The catch below then
									// logs it and no custom properties are added.
									xmlNamespaceManager.AddNamespace(ImportMessages.CustomPropertiesPrefix(), xmlDocument.DocumentElement.Attributes[ImportMessages.TargetNamespaceAttribute()].Value);
									XmlNodeList xmlNodeList = xmlDocument.SelectNodes(ImportMessages.CustomPropertyXPath(), xmlNamespaceManager);
									string value, innerText;
									foreach (XmlNode xmlNode in xmlNodeList)
									{
										// Each property is added inside its own try block. A node
										// without the name attribute, or an Add that throws, is
										// logged and the loop moves on to the next node.
										try
										{
											value = xmlNode.Attributes[ImportMessages.NameAttribute()].Value;
											innerText = xmlNode.InnerText;
											// The name attribute is used both as the collection
											// key and as the item's name, and the node's inner
											// text becomes the value.
											customProperties.Items.Add(value, new CustomPropertyItem(value, innerText));
										}
										catch (Exception ex)
										{
											ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.CustomPropertiesReadFailed(), new object[]
											{
												ImportMessages.CustomPropertyEntryFailed(),
												ex.Message
											});
										}
									}
								}
								catch (Exception ex2)
								{
									// Logs failures in loading or querying the document. Any
									// properties added before the failure stay in the collection.
									ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.CustomPropertiesReadFailed(), new object[]
									{
										ImportMessages.CustomPropertiesDocumentFailed(),
										ex2.Message
									});
								}
							}
						}
						catch (Exception ex3)
						{
							// Catches failures in creating or disposing the reader and only logs
							// them.
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ZipReaderLogSource(), ImportMessages.CustomPropertiesReadFailed(), ex3.Message);
						}
					}
				}
			}
		}
	}
}
