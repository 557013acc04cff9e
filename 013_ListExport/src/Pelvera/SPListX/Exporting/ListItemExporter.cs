/*
 * Exports one remote list item: it optionally fetches the item's permissions on a background task,
 * writes metadata rows for the selected versions and for the current item, and downloads the
 * item's attachments into the target folder. The helpers below build file and folder names by
 * replacing tokens in name templates from the settings, then strip characters that are invalid in
 * file names. All methods share per-item status fields such as sourceUrl, targetPath, statusCode,
 * statusMessage and updateProgress, and ReportProgress and FlushStatus read them. Each step must
 * therefore set these fields before it reports. PrepareExport decides whether any metadata or
 * attachment work runs at all. The permissions result is read just before each WriteMetadata call.
 */
using System;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Common;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Resources;
using Pelvera.SPListX.IO;
using Pelvera.SPListX.Logging;
using Pelvera.SPListX.Objects;

namespace Pelvera.SPListX.Exporting
{
	public partial class ListItemExporter : ExporterBase, ITreeNodeCollection, IExportProgress
	{


		/// <summary>
		/// Handles one item and always advances progressValue by progressStep in the finally block,
		/// whether the item succeeds, is skipped or fails. The cast of remoteObject sits outside
		/// the try, so a non-RemoteListItem argument throws to the caller without being logged.
		/// </summary>
		private void ExportListItem(string exportPath, string fileName, double progressStep, object remoteObject, bool suppressProgress, Guid jobId)
		{
			// Starts true and becomes false once the item is skipped, or once a version or the
			// current item passes the version filter; the finally block uses it to choose a "not
			// exported" message.
			bool notExported;
			Task<string> permissionsTask;
			// This field is shared with ExportAttachments, which clears it after its own
			// per-attachment reports; the final report in the finally block runs only while it is
			// set.
			this.updateProgress = true;
			notExported = true;
			RemoteListItem item = (RemoteListItem)remoteObject;
			permissionsTask = null;
			try
			{
				this.processedObjectCount++;
				this.processedItemCount++;
				if (this.settings.PermissionOptions.ExportPermission && this.settings.PermissionOptions.ExportItemPermissions && this.connection.SupportsPermissions())
				{
					// Permissions load on the thread pool while the rest of the export runs.
					// Reading Result later blocks until the load finishes and rethrows a failed
					// load as an AggregateException, which the outer catch logs.
					permissionsTask = Task<string>.Factory.StartNew(() =>
					{
						return this.connection.GetRolesAndMembersOfItem(item);
					});
				}
				// Resets every per-item status field so that values from the previous item do not
				// leak into this item's report.
				this.statusText = Data.ReadyStatus();
				this.sourceUrl = item.Url();
				this.parentUrl = item.Parent().Url();
				this.objectTypeText = this.GetObjectTypeText(item);
				if (item.ObjectType() == RemoteObjectType.ListItem || item.ObjectType() == RemoteObjectType.DocumentLibraryFile)
				{
					this.objectKind = 1;
				}
				else
				{
					this.objectKind = 0;
				}
				this.statusCode = 0;
				this.errorMessage = "";
				this.remarks = "";
				this.statusMessage = "";
				this.startTime = DateTime.Now;
				this.versionText = this.GetVersionText(item);
				this.sizeText = "";
				this.ownerText = "";
				this.additionalText = "";

				// Only the keep-folder-structure layout appends the item's folder path to
				// exportPath; an empty folder path leaves exportPath unchanged.
				if (this.folderLayout == Data.KeepFolderStructureLayout())
				{
					string folderPath = this.GetFolderPath(item, RemoteObjectType.Folder);

					if (!string.IsNullOrEmpty(folderPath))
					{
						exportPath = Path.Combine(exportPath, folderPath);
					}
					this.targetPath = Path.Combine(exportPath, fileName);
				}
				// A false result sends the item to the skip branch below, which reads skipReason
				// and statusMessage as PrepareExport left them.
				if (this.PrepareExport(item, exportPath, fileName, 1.0, suppressProgress))
				{
					if (this.settings.Metadata.CreateMetadataFile && (int)item.List().Web().Version().Family() >= 1)
					{
						// Version history rows are written unless only the latest version is
						// requested or the list template type is 112.
						if (this.settings.FileOptions.VersionType != Model.FileOptions.ExportVersionType.LatestVersion && item.List().TemplateType() != 112)
						{
							VersionCollection versions = item.GetVersions();
							try
							{
								foreach (ItemVersion version in versions)
								{
									try
									{
										// Clearing continueExport stops the version loop after the
										// current version, but the current item below is still
										// processed.
										if (!this.continueExport)
										{
											break;
										}
										this.statusText = Data.ExportingVersionStatus();
										this.sourceUrl = version.Item().Url();
										this.parentUrl = version.Item().Parent().Url();
										this.objectTypeText = this.GetObjectTypeText(item);
										this.objectKind = 0;
										this.statusCode = 0;
										this.errorMessage = "";
										this.remarks = "";
										this.statusMessage = "";
										this.sizeText = Data.NotAvailable();
										this.versionText = Data.NotAvailable();
										this.startTime = DateTime.Now;
										// By operator precedence, AllVersions qualifies on its
										// own, while the three filtered types also need
										// IsVersionSelected. For example, with MajorVersions and a
										// version that is not selected, nothing is written, but
										// the finally block still reports that version with "not
										// available" as its version text.
										if (this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.AllVersions || (this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificVersions || this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificDateVersions || this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.MajorVersions) && this.IsVersionSelected(-1, version.Id(), version.Timestamp()))
										{
											notExported = false;
											this.versionText = version.Id().ToString();
											this.versionExportCount++;
											if (this.settings.Metadata.ExportMetadataColumns != ExportMetadataColumns.None)
											{

												if (permissionsTask != null)
												{
													this.itemPermissions = permissionsTask.Result;
												}
												// A version passes its field values as both the
												// field list and the value list, with an empty
												// exported-files string and false; the current item
												// below passes Fields(), the attachment paths and
												// true.
												this.WriteMetadata(version.Item().List(), version.FieldValues(), version.FieldValues(), item.Url(), "", jobId, false);
											}
											// The reported target is the open metadata writer's
											// file name when a writer exists, and otherwise the
											// configured metadata path.
											if (this.metadataWriter != null)
											{
												this.targetPath = this.metadataWriter.FileName;
											}
											else
											{
												this.targetPath = this.settings.Metadata.MetadataFileExportPath;
											}
										}
									}
									catch (Exception ex)
									{
										// A failure on one version is logged and the loop moves on
										// to the next version.
										ErrorBL.Instance().WriteToLog(Data.ExportLogSource(), Data.ExportVersionLogContext(), ex.Message);
									}
									finally
									{
										// Each version gets its own progress line, labelled with
										// the item URL followed by the version number between the
										// prefix and the suffix.
										if (this.updateProgress)
										{
											this.UpdateProgressBar();
											this.ReportProgress(string.Concat(this.sourceUrl, Data.VersionLabelPrefix(), this.versionText, Data.VersionLabelSuffix()), this.targetPath, 0.0, 0.0, 0.0, 0.0);
										}
									}
								}
							}
							finally
							{
								if (versions != null)
								{
									((IDisposable)versions).Dispose();
								}
							}
						}
						else if (item.List().Web().Version().Family() == SPVersionFamily.Unknown)
						{
							this.UpdateProgressBar();
							this.ReportProgress(this.sourceUrl, this.targetPath, 1.0, 1.0, 0.0, 0.0);
						}
					}
					// Defaults to the export folder; it is replaced by the list of downloaded
					// attachment paths when physical files are exported.
					string exportedFiles = exportPath;
					// Uses the same precedence as the version filter above, except that
					// LatestVersion also qualifies unconditionally.
					if (this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.LatestVersion || this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.AllVersions || (this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificVersions || this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.SpecificDateVersions || this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.MajorVersions) && this.IsVersionSelected(-1, item.Version(), item.Modified()))
					{
						notExported = false;
						if (this.settings.FileOptions.ExportPhysicalFile && this.destination.Kind() != 1)
						{
							this.statusText = Data.DownloadingFileStatus();
							if (this.settings.FolderOptions.CreateFolderForAttachments)
							{
								string attachmentFolder = this.GetAttachmentFolderName(item);
								// GetAttachmentFolderName returns an empty string when the item
								// has no attachments, and Path.Combine with an empty part leaves
								// the path unchanged.
								exportPath = Path.Combine(exportPath, attachmentFolder);
							}
							exportedFiles = this.ExportAttachments(item, exportPath);
							// ExportAttachments has already reported each attachment, so the final
							// report is suppressed unless the metadata step below turns it back
							// on.
							this.updateProgress = false;
						}
						this.sizeText = "";
						this.versionText = this.GetVersionText(item);
						this.sourceUrl = item.Url();
						this.parentUrl = item.Parent().Url();
						this.startTime = DateTime.Now;
						if (this.settings.Metadata.CreateMetadataFile)
						{
							this.statusText = Data.WritingMetadataStatus();
							if (permissionsTask != null)
							{
								this.itemPermissions = permissionsTask.Result;
							}
							this.WriteMetadata(item.List(), item.Fields(), item.FieldValues(), item.Url(), exportedFiles, jobId, true);
							if (this.metadataWriter != null)
							{
								this.targetPath = this.metadataWriter.FileName;
							}
							else
							{
								this.targetPath = this.settings.Metadata.MetadataFileExportPath;
							}
							this.updateProgress = true;
						}
						// The item is logged and counted as exported here, even when no attachment
						// was downloaded.
						this.LogExportedItem(item.Url(), this.startTime, this.itemSize);
						this.exportedItemCount++;
					}
				}
				else
				{
					notExported = false;
					this.skippedItemCount++;
					// An explicit skip reason produces status -4 and uses the reason as the error
					// text. Otherwise a generic message is set only when PrepareExport left no
					// message of its own.
					if (!string.IsNullOrEmpty(this.skipReason))
					{
						this.statusCode = -4;
						this.statusMessage = Data.SkippedStatus();
						this.errorMessage = this.skipReason;
					}
					else if (string.IsNullOrEmpty(this.statusMessage))
					{
						this.statusMessage = Data.NotExportedStatus();
					}
				}

			}
			catch (Exception ex)
			{
				// Any failure records status -700 and forces the final progress report, so the
				// failure is shown.
				this.updateProgress = true;
				this.statusCode = -700;
				this.errorMessage = ex.Message;
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.ExportListItemLogContext(), ex.Message);
			}
			finally
			{
				this.progressValue += progressStep;
				if (this.settings.Metadata.CreateMetadataFile && this.settings.FileOptions.ExportPhysicalFile && this.destination.Kind() != 1)
				{
					// The no-attachments note is added only when statusCode was set to 1 by the
					// calls above; this method itself only assigns 0, -4 or -700.
					if (item.Attachments() != null && item.Attachments().FileNames().Count == 0 && this.statusCode == 1 && !suppressProgress)
					{
						this.statusMessage += Data.NoAttachmentsNote();
					}
					else if (suppressProgress)
					{
						this.updateProgress = false;
					}
				}
				else if (this.destination.Kind() != 0)
				{
					if (suppressProgress)
					{
						this.updateProgress = false;
					}
				}
				// notExported is still true when the item passed PrepareExport but no version and
				// not the current item passed the filter, or when an exception occurred before any
				// part was marked exported. In those cases the status message is overwritten;
				// otherwise ExportState is reset.
				if (notExported && this.settings.Metadata.CreateMetadataFile)
				{
					this.statusMessage = Data.MetadataNotExportedStatus();
				}
				else if (notExported && this.settings.FileOptions.ExportPhysicalFile)
				{
					this.statusMessage = Data.FileNotExportedStatus();
				}
				else
				{
					ExportState.Reset();
				}
				if (this.updateProgress)
				{
					this.UpdateProgressBar();

					this.ReportProgress(this.sourceUrl, this.targetPath, 1.0, 1.0, 0.0, 0.0);
				}
				// Flushes after the final report, so the flushed status matches what was just
				// reported.
				this.FlushStatus();
				// Task.Dispose throws for a task that has not finished, so only a task that ran to
				// completion is disposed here.
				if (permissionsTask != null && permissionsTask.Status == TaskStatus.RanToCompletion)
				{
					permissionsTask.Dispose();
					permissionsTask = null;
				}
			}
		}


		/// <summary>
		/// Downloads every attachment of the item into folder and returns the downloaded paths,
		/// each one followed by the path-list separator; the result is an empty string when nothing
		/// is downloaded. Errors on a single attachment are logged, and the loop continues.
		/// </summary>
		private string ExportAttachments(RemoteListItem item, string folder)
		{
			string exportedPaths = string.Empty;
			bool downloaded = false;
			RemoteFile attachment = null;
			// These default to the current time and are replaced by the item's own dates only when
			// the item has attachments; they are passed to DownloadAttachment.
			DateTime created = DateTime.Now;
			DateTime modified = DateTime.Now;
			try
			{
				if (item.Attachments() != null && item.Attachments().FileNames().Count > 0)
				{
					created = item.Created();
					modified = item.Modified();
					foreach (string attachmentName in item.Attachments().FileNames())
					{
						try
						{
							attachment = item.Attachments().GetFile(attachmentName);
							this.sourceUrl = attachment.Url();
							// The size field is converted to kilobytes and added to both the total
							// and the exported size before the download is attempted.
							this.attachmentSize = this.ToKilobytes(Convert.ToInt64(attachment.FieldValues()[Data.FileSizeField()]));
							this.sizeText = this.attachmentSize.ToString();
							this.totalSize += this.attachmentSize;
							this.exportedSize += this.attachmentSize;
							if (!LongPathDirectory.Exists(folder))
							{
								LongPathDirectory.Create(folder);
							}
							string attachmentTitle = this.ReplaceInvalidFileNameChars(attachment.Title());
							string targetFile = Path.Combine(folder, attachmentTitle);
							// When the target file already exists and masking is on, a masked name
							// is built and the attachment's extension is kept. For example, with
							// "report.pdf", the text from the last separator (".pdf") is appended
							// to the masked name; a title with no separator gets no extension.
							if (LongPathFile.Exists(targetFile) && this.settings.FileOptions.FileMaskingOption)
							{
								string maskedName = this.BuildMaskedFileName(item, targetFile);
								int extensionIndex = attachmentTitle.LastIndexOf(Data.ExtensionSeparator());
								string extension = extensionIndex >= 0 ? attachmentTitle.Substring(extensionIndex) : "";
								targetFile = Path.Combine(folder, string.Concat(maskedName, extension));
							}
							this.targetPath = targetFile;
							// A download happens only when the file is absent or overwriting is
							// allowed. Otherwise status 2 is recorded, and the caller's final
							// report is suppressed.
							if (!LongPathFile.Exists(targetFile) || this.settings.FileOptions.FileOverWriteOption)
							{
								downloaded = this.DownloadAttachment(targetFile, attachment, created, modified);
							}
							else
							{
								this.updateProgress = false;
								this.statusCode = 2;
								this.statusMessage = Data.FileAlreadyExistsStatus();
							}
							if (downloaded)
							{
								exportedPaths = string.Concat(exportedPaths, targetFile, Data.PathListSeparator());
							}
						}
						catch (Exception ex)
						{
							ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.ExportAttachmentsLogContext(), ex.Message);
						}
						finally
						{
							// Every attachment reports progress, even after a failure, using the
							// sourceUrl and targetPath that were last set.
							this.UpdateProgressBar();
							this.ReportProgress(this.sourceUrl, this.targetPath, 0.0, 0.0, 0.0, 0.0);
						}
					}
				}
				else if (!this.settings.Metadata.CreateMetadataFile)
				{
					// When there are no attachments and no metadata file will be written, this
					// method marks the item as done itself, because no later step reports it.
					this.statusMessage = Data.NoAttachmentsStatus();

					this.UpdateProgressBar();

					this.ReportProgress(this.sourceUrl, this.targetPath, 1.0, 1.0, 0.0, 0.0);
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.ExportAttachmentsLogContext(), ex.Message);
			}
			return exportedPaths;
		}


		/// <summary>
		/// Fills the AlternateFileName template with values from the item and the job, and returns
		/// an empty string when the template is empty. If a lookup throws, the text substituted up
		/// to that point is returned. The counter token is turned into a placeholder, then numbers
		/// are tried from 1 upward in filePath's folder with filePath's extension. For example, if
		/// the candidates for 1 and 2 both exist, the name uses 3.
		/// </summary>
		private string BuildMaskedFileName(RemoteListItem item, string filePath)
		{
			string text = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(this.settings.FileOptions.AlternateFileName))
				{
					text = this.settings.FileOptions.AlternateFileName;
					text = text.Replace(Data.ListNameToken(), item.List().Title());
					text = text.Replace(Data.SiteNameToken(), item.Web().Title());
					text = text.Replace(Data.DateToken(), DateTime.Now.ToString(Data.DateFormat()));
					text = text.Replace(Data.JobNameToken(), this.settings.JobName());
					text = text.Replace(Data.VersionToken(), item.Version().ToString());
					text = text.Replace(Data.ModifiedDateToken(), item.Modified().ToString(Data.FileDateFormat()));
					text = text.Replace(Data.CreatedDateToken(), item.Created().ToString(Data.FileDateFormat()));
					text = text.Replace(Data.FileNameToken(), Path.GetFileNameWithoutExtension(filePath));
					if (text.Contains(Data.CounterToken()))
					{
						int counter = 1;
						text = text.Replace(Data.CounterToken(), Data.CounterPlaceholder());
						string candidate = text.Replace(Data.CounterPlaceholder(), counter.ToString());
						string candidatePath = string.Format(Data.FilePathFormat(), Path.GetDirectoryName(filePath), candidate, Path.GetExtension(filePath));
						while (LongPathFile.Exists(candidatePath))
						{
							counter++;
							candidate = text.Replace(Data.CounterPlaceholder(), counter.ToString());
							candidatePath = string.Format(Data.FilePathFormat(), Path.GetDirectoryName(filePath), candidate, Path.GetExtension(filePath));
						}
						text = candidate;
					}
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.BuildFileNameLogContext(), ex.Message);
			}
			return text;
		}


		private string FormatAccountName(string account)
		{
			string text = "";
			try
			{
				if (account.Contains(Data.AccountDomainMarker()))
				{
					string[] array = account.Split(new char[]
					{
						'@'
					});
					array[1] = array[1].Substring(0, array[1].LastIndexOf('.'));
					text = string.Format(Data.AccountNameFormat(), array[1], array[0]);
				}
				else
				{
					text = account;
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.FormatAccountLogContext(), ex.Message);
			}
			return this.ReplaceInvalidFileNameChars(text);
		}


		/// <summary>
		/// Fills the VersionFileName template. When version is null, the file's current version
		/// number is used instead of a history entry's id.
		/// </summary>
		private string BuildVersionFileName(RemoteFile file, FileVersion version)
		{
			string text = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(this.settings.FileOptions.VersionFileName))
				{
					text = this.settings.FileOptions.VersionFileName;
					text = text.Replace(Data.ListNameToken(), file.List().Title());
					text = text.Replace(Data.DateToken(), DateTime.Now.ToString(Data.DateFormat()));
					text = text.Replace(Data.FileNameToken(), Path.GetFileNameWithoutExtension(file.Url()));
					if (version == null)
					{
						text = text.Replace(Data.VersionToken(), file.Version().ToString());
					}
					else
					{
						text = text.Replace(Data.VersionToken(), version.Id().ToString());
					}
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.BuildFileNameLogContext(), ex.Message);
			}
			return text;
		}


		/// <summary>
		/// Like BuildMaskedFileName, but it adds tokens for the author, editor, ids, folder name
		/// and a new GUID on every call, and it formats dates with DateFormat rather than
		/// FileDateFormat. Account names go through FormatAccountName, so they contain no
		/// characters that are invalid in file names.
		/// </summary>
		private string BuildAlternateFileName(RemoteFile file, FileVersion version, string filePath)
		{
			string text = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(this.settings.FileOptions.AlternateFileName))
				{
					text = this.settings.FileOptions.AlternateFileName;
					text = text.Replace(Data.ListNameToken(), file.List().Title());
					text = text.Replace(Data.DateToken(), DateTime.Now.ToString(Data.DateFormat()));
					text = text.Replace(Data.JobNameToken(), this.settings.JobName());
					text = text.Replace(Data.CreatedDateToken(), file.Created().ToString(Data.DateFormat()));
					text = text.Replace(Data.ModifiedDateToken(), file.Modified().ToString(Data.DateFormat()));
					text = text.Replace(Data.GuidToken(), Guid.NewGuid().ToString(Data.GuidFormat()));
					text = text.Replace(Data.AuthorToken(), this.FormatAccountName(file.Author()));
					text = text.Replace(Data.EditorToken(), this.FormatAccountName(file.Editor()));
					text = text.Replace(Data.IdToken(), file.Id().ToString());
					text = text.Replace(Data.ItemIdToken(), file.ItemId().ToString());
					text = text.Replace(Data.FileNameToken(), Path.GetFileNameWithoutExtension(filePath));
					if (version == null)
					{
						text = text.Replace(Data.VersionToken(), file.Version().ToString());
					}
					else
					{
						text = text.Replace(Data.VersionToken(), version.Id().ToString());
					}
					if (text.Contains(Data.FolderNameToken()))
					{
						// The folder token becomes the last segment of the directory part of the
						// file URL, meaning the text after the final path separator.
						string directoryName = Path.GetDirectoryName(file.Url());
						text = text.Replace(Data.FolderNameToken(), directoryName.Substring(directoryName.LastIndexOf(Data.PathSeparator()) + 1));
					}
					if (text.Contains(Data.CounterToken()))
					{
						int counter = 1;
						text = text.Replace(Data.CounterToken(), Data.CounterPlaceholder());
						string candidate = text.Replace(Data.CounterPlaceholder(), counter.ToString());
						string candidatePath = string.Format(Data.FilePathFormat(), Path.GetDirectoryName(filePath), candidate, Path.GetExtension(filePath));
						while (LongPathFile.Exists(candidatePath))
						{
							counter++;
							candidate = text.Replace(Data.CounterPlaceholder(), counter.ToString());
							candidatePath = string.Format(Data.FilePathFormat(), Path.GetDirectoryName(filePath), candidate, Path.GetExtension(filePath));
						}
						text = candidate;
					}
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.BuildFileNameLogContext(), ex.Message);
			}
			return text;
		}

		/// <summary>
		/// Fills the attachment folder template only when a template is set and the item has
		/// attachments; otherwise it returns an empty string. If the Title field is missing, the
		/// fallback field is used. A failure sets status -700 and its message on the shared status,
		/// so the item reports the error.
		/// </summary>
		private string GetAttachmentFolderName(RemoteListItem item)
		{
			string text = string.Empty;
			try
			{
				if (this.settings.FileOptions.AttachmentFolderName != null && item.HasAttachments())
				{
					text = this.settings.FileOptions.AttachmentFolderName;
					text = text.Replace(Data.ListNameToken(), item.List().Title());
					text = text.Replace(Data.SiteNameToken(), item.List().Web().Title());
					text = text.Replace(Data.JobNameToken(), this.settings.JobName());
					text = text.Replace(Data.DateToken(), DateTime.Now.ToString(Data.DateFormat()));
					text = text.Replace(Data.AttachmentItemIdToken(), item.Id().ToString());
					if (item.Fields().Contains(Data.TitleField()))
					{
						text = text.Replace(Data.TitleToken(), item.Fields()[Data.TitleField()].ToString());
					}
					else
					{
						text = text.Replace(Data.TitleToken(), item.Fields()[Data.FallbackTitleField()].ToString());
					}
					text = this.ReplaceInvalidFileNameChars(text);
				}
			}
			catch (Exception ex)
			{
				this.statusCode = -700;
				this.errorMessage = ex.Message;
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.AttachmentFolderLogContext(), ex.Message);
			}
			return text;
		}


		/// <summary>
		/// Replaces each of the nine characters that Windows forbids in file names with '_'; for
		/// example, "a/b:c" becomes "a_b_c". A null name yields an empty string, because
		/// StringBuilder treats null as empty.
		/// </summary>
		private string ReplaceInvalidFileNameChars(string name)
		{
			StringBuilder stringBuilder = new StringBuilder(name);
			try
			{
				char[] array = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };
				foreach (char find in array)
				{
					stringBuilder.Replace(find, '_');
				}
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.ReplaceInvalidCharsLogContext(), ex.Message);
			}
			return stringBuilder.ToString();
		}


		private string BuildVersionFolderName(RemoteFile file, string version)
		{
			string text = string.Empty;
			try
			{
				// The folder template depends on the version type: one template for the latest
				// version only, another for every other type. A null template makes Replace throw;
				// the exception is logged, and null is returned.
				if (this.settings.FileOptions.VersionType == Model.FileOptions.ExportVersionType.LatestVersion)
				{
					text = this.settings.FileOptions.LatestVersionFolderName;
				}
				else
				{
					text = this.settings.FileOptions.VersionFolderName;
				}
				text = text.Replace(Data.ListNameToken(), file.List().Title());
				text = text.Replace(Data.DateToken(), DateTime.Now.ToString(Data.DateFormat()));
				text = text.Replace(Data.VersionToken(), version);
			}
			catch (Exception ex)
			{
				ErrorBL.Instance().WriteToLog(Data.LogSource(), Data.VersionFolderLogContext(), ex.Message);
			}
			return text;
		}
	}
}
