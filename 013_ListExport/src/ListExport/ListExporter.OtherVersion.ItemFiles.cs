/*
 * Exports one list item per call. It resets the exporter's per-item status fields, decides whether
 * the item qualifies, writes metadata rows for its versions and its current state, saves its
 * attachments as loose files or into a zip archive, and finally reports status, audit counters and
 * the output row. Those status fields (ListRootUrl, FilePath, lastResponse, itemErrorCode and
 * others) are shared instance state that WriteCompletedItem, AddOrUpdateItem and ExportToFile
 * read, so each must be set before those calls. Helpers fill alternate and version file name
 * templates, turn an email into a login name, and format a saved-search column value into a folder
 * name.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using a;
using ExportContracts;
using Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using RemoteSiteModel;
using __na4e095aa78f13ad9dfa25156;
using ExportVersionType = Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType;

namespace ListExport
{
	public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
	{
		/// <summary>
		/// Returns _count, which is updated from AttachmentCount only when physical files are
		/// exported; otherwise the value left by an earlier call is returned. The weight is added
		/// to CompletedWeight on every path, including failures.
		/// </summary>
		public int ExportItem(string exportPath, string fileName, string outputSuffix, string outputPrefix, double weight, object item, bool suppressStatus, Guid listId)
		{
            // The context carries the job and its owner so that the background permission resolve
            // can read them.
            ListExporter.ExportContext context = new ListExporter.ExportContext();
            context.Owner = this;
            IsExporting = true;
            ReportItemStatus = true;
            // flag stays true only if the item passed ShouldExportFile but neither a version nor
            // the current version was selected; the finally block then records a not-exported
            // response and skips the audit counters.
            bool flag = true;
            context.Job = (ExportJob)item;
            Task<string> task = null;
            OutputSuffix = outputSuffix;
            OutputPrefix = outputPrefix;
            blExported = false;
            FilePrefix = exportPath;
            try
            {
                RequestCount++;
                ItemCount++;
                if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions && ExportLicense.IsPermissionExportLicensed())
                {
                    // Permissions are resolved in parallel. task.Result is read just before each
                    // ExportData call and assigned to OutputDirectory, which blocks until the
                    // resolve finishes.
                    task = Task<string>.Factory.StartNew(new Func<string>(context.ResolveUrl));
                }
                searchStatus = ExportStrings.azr();
                ListRootUrl = context.Job.GetTitle();
                FileURL = context.Job.GetParentFolder().GetTitle();
                FileRef = GetSourceUrl(context.Job);
                FileIdentifier = context.Job.GetId().ToString();
                // Document libraries and lists themselves are marked with FSObjType 1; all other
                // objects get 0.
                if (context.Job.GetObjectType() == RemoteObjectType.DocumentLibrary || context.Job.GetObjectType() == RemoteObjectType.List)
                {
                    FSObjType = 1;
                }
                else
                {
                    FSObjType = 0;
                }
                // Clearing the error and response fields here keeps values from the previous item
                // out of this item's status row.
                itemErrorCode = 0;
                itemErrorReason = "";
                ExportFailureReason = "";
                lastResponse = "";
                ItemStartTime = DateTime.Now;
                VersionNumber = ExtractFileNameFromItem(context.Job);
                rdsContentLength = "";
                VersionSpecificData = "";
                Modified = "";
                ContentLength = 0d;
                ErrorMessage = fileName;
                // When the export object type matches this string, a folder name built from the
                // item is appended to exportPath, so both the existence check and the saved files
                // use that subfolder.
                if (ExportObjectType == ExportStrings.й())
                {
                    string _s = BuildSearchFolderName(context.Job, RemoteObjectType.Folder);
                    if (string.IsNullOrEmpty(_s) == false)
                    {
                        exportPath = Path.Combine(exportPath, _s);
                    }
                    FilePath = Path.Combine(exportPath, fileName);
                }
                // Starts empty, so ExportData receives an empty map on servers below major version
                // 16, where sharing links are not queried.
                Dictionary<string, string> tripleItems = new Dictionary<string, string>();
                if (ShouldExportFile(context.Job, exportPath, fileName, 1, suppressStatus))
                {
                    if (ExportConfig.GetSite().RequestManager.GetServerInfo().GetMajorVersion() >= 16)
                    {
                        tripleItems = GetSharingLinks(ExportConfig, context.Job.GetId());
                    }
                    // Version rows are written only when a metadata file is wanted and the site's
                    // version family is 1 or higher.
                    if (ExportSettings.Metadata.CreateMetadataFile && (int)context.Job.GetList().GetSite().GetVersion().GetVersionFamily() >= 1)
                    {
                        // The per-version loop is skipped for the latest-version-only setting and
                        // for lists with base template 112.
                        if (ExportSettings.FileOptions.VersionType != ExportVersionType.LatestVersion && context.Job.GetList().GetBaseTemplate() != 112)
                        {
                            using (ItemVersionCollection versions = context.Job.GetVersions())
                            {
                                // Each version gets its own status row. Fields are reset, and the
                                // finally block reports ListRootUrl joined with the version number
                                // even when the version was not selected or an exception was
                                // logged.
                                foreach (ItemVersion version in versions)
                                {
                                    try
                                    {
                                        // Leaving the loop still runs the finally block, so the
                                        // version being processed is reported once before the loop
                                        // stops.
                                        if (IsBufferingEnabled == false)
                                            break;
                                        searchStatus = ExportStrings.bjm();
                                        ListRootUrl = version.GetItem().GetTitle();
                                        FileURL = version.GetItem().GetParentFolder().GetTitle();
                                        FileRef = GetSourceUrl(context.Job);
                                        FileIdentifier = context.Job.GetId().ToString();
                                        FSObjType = 0;
                                        itemErrorCode = 0;
                                        itemErrorReason = "";
                                        ExportFailureReason = "";
                                        lastResponse = "";
                                        rdsContentLength = ExportStrings.Ь();
                                        VersionNumber = ExportStrings.Ь();
                                        ItemStartTime = DateTime.Now;
                                        // Version type 0 takes every version; the specific, date
                                        // and major modes take only the versions that
                                        // IsVersionIncluded accepts for the version id and date.
                                        if (ExportSettings.FileOptions.VersionType == 0 || ((ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions ||
                                            ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions) &&
                                            IsVersionIncluded(-1, version.GetId(), version.GetVersionDate())))
                                        {
                                            flag = false;
                                            VersionNumber = version.GetId().ToString();
                                            VersionCount++;
                                            if (ExportSettings.Metadata.ExportMetadataColumns != 0)
                                            {
                                                if (task != null)
                                                    OutputDirectory = task.Result;
                                                // The version's properties are passed both as fields
                                                // and as properties, and the same sharing-links map
                                                // is used for every version row.
                                                ContentLength += ExportData(version.GetItem().GetList(), version.GetProperties(), version.GetProperties(), context.Job.GetTitle(), "", FilePrefix, context.Job.GetFileRef(), listId, false, null, tripleItems);
                                            }
                                            // FilePath points to the open metadata file when a
                                            // history writer exists, and otherwise to the
                                            // configured metadata path.
                                            if (downloadHistoryWriter != null)
                                                FilePath = downloadHistoryWriter.FileName;
                                            else
                                                FilePath = ExportSettings.Metadata.MetadataFileExportPath;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bjn(), ex.Message);
                                    }
                                    finally
                                    {
                                        if (ReportItemStatus)
                                        {
                                            WriteCompletedItem();
                                            AddOrUpdateItem(string.Concat(ListRootUrl, ExportStrings.ј(), VersionNumber, ExportStrings.bjo()), FilePath, 0d, 0d, 0d, 0d);
                                        }
                                    }
                                }
                            }
                        }
                        else if (context.Job.GetList().GetSite().GetVersion().GetVersionFamily() == SPVersionFamily.SharePointOnline)
                        {
                            WriteCompletedItem();
                            AddOrUpdateItem(ListRootUrl, FilePath, 1, 1, 0.0, 0.0);
                        }
                    }
                    // Holds the directory passed to ExportData. Once physical files are exported,
                    // it is replaced by the attachment result: the joined saved paths or the zip
                    // path.
                    string physicalFileExportDirectory = exportPath;
                    // Uses the same selection rule as the version loop, applied to the item's
                    // current version and modified date; latest-version mode always selects the
                    // item.
                    if (ExportSettings.FileOptions.VersionType == ExportVersionType.LatestVersion || ExportSettings.FileOptions.VersionType == 0 ||
                        ((ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificVersions || ExportSettings.FileOptions.VersionType == ExportVersionType.SpecificDateVersions ||
                        ExportSettings.FileOptions.VersionType == ExportVersionType.MajorVersions) &&
                        IsVersionIncluded(-1, context.Job.GetVersion(), context.Job.GetModified())))
                    {
                        flag = false;
                        // Export type 1 never writes physical files.
                        if (ExportSettings.FileOptions.ExportPhysicalFile && ExportConfig.GetExportType() != 1)
                        {
                            searchStatus = ExportStrings.bjp();
                            if (ExportSettings.FolderOptions.CreateFolderForAttachments == true)
                            {
                                string attachmentFolder = BuildAttachmentFolderPath(context.Job);
                                exportPath = Path.Combine(exportPath, attachmentFolder);
                            }
                            if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableAttachmentPackaging)
                            {
                                // Both packaging switches must be on for the zip path; otherwise
                                // each attachment is saved as its own file. Either call adds to
                                // AttachmentCount through the ref argument.
                                physicalFileExportDirectory = ExportAttachmentsAsZip(context.Job, exportPath, ref AttachmentCount);
                            }
                            else
                            {
                                physicalFileExportDirectory = ExportAttachmentFiles(context.Job, exportPath, ref AttachmentCount);
                            }
                            _count = AttachmentCount;
                            // Cleared so that the finally block does not write a second row for an
                            // item whose attachments already reported. The metadata branch below
                            // sets it again.
                            ReportItemStatus = false;
                        }
                        // These fields are reset to the item's own values because the version loop
                        // and the attachment helpers overwrote them.
                        rdsContentLength = "";
                        VersionNumber = ExtractFileNameFromItem(context.Job);
                        ListRootUrl = context.Job.GetTitle();
                        FileURL = context.Job.GetParentFolder().GetTitle();
                        ItemStartTime = DateTime.Now;
                        if (ExportSettings.Metadata.CreateMetadataFile == true)
                        {
                            searchStatus = ExportStrings.bjq();
                            if (task != null)
                                OutputDirectory = task.Result;
                            ContentLength += ExportData(context.Job.GetList(), context.Job.GetFields(), context.Job.GetProperties(), context.Job.GetTitle(), physicalFileExportDirectory, FilePrefix, context.Job.GetFileRef(), listId, true, context.Job, tripleItems);
                            if (downloadHistoryWriter != null)
                                FilePath = downloadHistoryWriter.FileName;
                            else
                                FilePath = ExportSettings.Metadata.MetadataFileExportPath;
                            // When the response equals this particular value and attachments were
                            // saved, the attachment count is appended between two fixed strings;
                            // for example, 3 attachments add the first string, then "3", then the
                            // second.
                            if (lastResponse.Equals(ExportStrings.з(), StringComparison.InvariantCultureIgnoreCase) && AttachmentCount > 0)
                                lastResponse = lastResponse + ExportStrings.bjr() + AttachmentCount + ExportStrings.bjs();
                            ReportItemStatus = true;
                        }
                        // Records the file entry with the item's start time, fileMaxSize and
                        // current version.
                        SetFileRecord(context.Job.GetTitle(), ItemStartTime, fileMaxSize, context.Job.GetVersion().ToString());
                        ExportedItemCount++;
                        ProcessedVersionCount++;
                    }
                    // With one metadata file per item, the writer is closed and cleared so the
                    // next item opens a new file.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && downloadHistoryWriter != null)
                    {
                        downloadHistoryWriter.Close();
                        downloadHistoryWriter = null;
                    }
                }
                else
                {
                    // Skipped items also clear flag, so they still reach the audit branch in the
                    // finally block.
                    flag = false;
                    SkippedItemCount++;
                    // A non-empty ConditionText is reported as error code -4, with the text as the
                    // reason. Otherwise a default response is set only if none was left by
                    // ShouldExportFile.
                    if (string.IsNullOrEmpty(ConditionText) == false)
                    {
                        itemErrorCode = -4;
                        lastResponse = ExportStrings.bjt();
                        itemErrorReason = ConditionText;
                    }
                    else if (string.IsNullOrEmpty(lastResponse))
                    {
                        lastResponse = ExportStrings.bju();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception forces a status row with error code -700 and the exception
                // message.
                ReportItemStatus = true;
                itemErrorCode = -700;
                itemErrorReason = ex.Message;
                ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjv(), ex.Message);
            }
            finally
            {
                CompletedWeight += weight;
                // When metadata, physical files and an export type other than 1 all apply, an item
                // with suppressStatus set writes no row here. The first branch only replaces a
                // null response with an empty string for items with no attachments and error code
                // 1.
                if (ExportSettings.Metadata.CreateMetadataFile && ExportSettings.FileOptions.ExportPhysicalFile && ExportConfig.GetExportType() != 1)
                {
                    if (context.Job.GetAttachments() != null && context.Job.GetAttachments().GetNames().Count == 0 && itemErrorCode == 1 && suppressStatus == false)
                    {
                        lastResponse = lastResponse == null ? "" : lastResponse;
                    }
                    else if (suppressStatus == true)
                    {
                        ReportItemStatus = false;
                    }
                }
                else if (ExportConfig.GetExportType() != 0 & suppressStatus == true)
                {
                    ReportItemStatus = false;
                }
                // Usage and audit counters are updated only when flag was cleared.
                if (flag && ExportSettings.Metadata.CreateMetadataFile == true)
                {
                    lastResponse = ExportStrings.bjw();
                }
                else if (flag && ExportSettings.FileOptions.ExportPhysicalFile == true)
                {
                    lastResponse = ExportStrings.bjx();
                }
                else
                {
                    UsageStatistics.AddContentLength(ContentLength);
                    ExportAudit.IncreaseExportedDBObjectsCount();
                    ExportAudit.AddExportItemsInfo(OriginalURL, ExportObjectType, ContentLength, AttachmentCount, ExportSettings.GetExportFormat());
                    ExportAudit.DecreaseExportItemsCounter();
                }
                // The final row for the item uses the item-level fields, with CurrentItemSize
                // cleared first.
                if (ReportItemStatus)
                {
                    CurrentItemSize = 0;
                    WriteCompletedItem();
                    AddOrUpdateItem(ListRootUrl, FilePath, 1, 1, 0.0, 0.0);
                }
                // ExportToFile runs on every path: success, skip or failure.
                ExportToFile();
                // The task is disposed only when it completed successfully; a faulted or
                // still-running task is left as it is.
                if (task != null && task.Status == TaskStatus.RanToCompletion)
                {
                    task.Dispose();
                    task = null;
                }
            }
            return _count;
		}

		/// <summary>
		/// Saves all attachments of a job into one zip archive, named from the job id, inside
		/// exportPath or an optional saved-search subfolder of it. Each attachment is written
		/// through the ZipExportWriter to a staging directory (exportPath plus a fixed suffix), and
		/// the staging directory is zipped once after the loop. Returns the current FilePath when
		/// an attachment write succeeds, else an empty string. Exceptions are logged rather than
		/// thrown, and the writer is always disposed.
		/// </summary>
		private string ExportAttachmentsAsZip(ExportJob job, string exportPath, ref int exportedCount)
		{
			string result = string.Empty;
			bool flag = false;
			bool flag2 = false;
			AttachmentItem attachment = null;
            ExportWriter writer = null;
			DateTime createdDate = DateTime.Now;
			DateTime modifiedDate = DateTime.Now;
            ContentLength = 0.0;
            // TrimEnd with an empty char array removes trailing white space only.
            exportPath = exportPath.TrimEnd(new char[]
			{
			});
			try
			{
				if (job.GetAttachments() != null && job.GetAttachments().GetNames().Count > 0)
				{
					createdDate = job.GetCreated();
					modifiedDate = job.GetModified();
					// Base template 108 forces FSObjType to 0.
					if (job.GetList().GetBaseTemplate() == 108)
					{
                        FSObjType = 0;
					}
					if (!DirectoryHelper.Exists(exportPath))
					{
						DirectoryHelper.Create(exportPath);
					}
					// A saved-search folder name is resolved against the item's properties and
					// added as a further subfolder; for example, a column value "North" gives
					// exportPath plus the separator plus "North".
					if (!string.IsNullOrEmpty(this.savedSearchFolderName.Trim()))
					{
						string text = this.FormatFieldValueForFileName(job.GetProperties(), this.savedSearchFolderName.Trim());
						exportPath = exportPath + ExportStrings.ι() + text;
						if (!DirectoryHelper.Exists(exportPath))
						{
							DirectoryHelper.Create(exportPath);
						}
					}
					writer = new ListExporter.ZipExportWriter(this);
					writer.OpenOrCreate(Path.Combine(exportPath, job.GetId().ToString() + ExportStrings.ύ()));
					string zipFilePath = exportPath + ExportStrings.bjk();
					foreach (string attachmentName in job.GetAttachments().GetNames())
					{
						try
						{
							attachment = job.GetAttachments().GetAttachment(attachmentName);
							ListRootUrl = attachment.GetTitle();
							// The size is read from the attachment properties and rounded to
							// kilobytes for the status fields, while the raw byte count from
							// GetSize goes into TotalBytes.
							ItemNumber = ToRoundedKilobytes(Convert.ToInt64(attachment.GetProperties()[ExportStrings.anz()]));
							rdsContentLength = ItemNumber.ToString();
							TotalContentLength += ItemNumber;
							CurrentItemSize = ItemNumber;
							writer.PrepareAttachmentExport(exportPath, job, attachment.GetName());
							if (!DirectoryHelper.Exists(zipFilePath))
							{
								DirectoryHelper.Create(zipFilePath);
							}
							// flag reports whether the write succeeded; flag2 is an out value set
							// by the writer.
							flag = writer.WriteAttachmentStream(zipFilePath, attachment, out flag2, createdDate, modifiedDate);
                            TotalBytes += (ulong)attachment.GetSize();
							if (flag)
							{
								if ((int)ExportConfig.GetSite().GetVersion().GetVersionFamily() > 1)
								{
									rdsContentLength = ItemNumber.ToString();
									TotalContentLength += ItemNumber;
									CurrentItemSize = ItemNumber;
                                    TotalBytes += (ulong)ItemNumber;
                                }
                                // ContentLength accumulates the raw sizes of successful writes. It
                                // was zeroed at entry, so it covers only this job's attachments.
                                ContentLength += Convert.ToInt64(attachment.GetProperties()[ExportStrings.anz()]);
                                result = FilePath;
								exportedCount++;
							}
						}
						catch (Exception ex)
						{
							ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjl(), ex.Message);
						}
						finally
						{
							WriteCompletedItem();
							// A row with zero progress is reported only when flag2 is set and the
							// write failed; every other case reports progress 1,1.
							if (flag2 && !flag)
							{
								AddOrUpdateItem(ListRootUrl, FilePath, 0, 0, 0.0, 0.0);
							}
							else
							{
								AddOrUpdateItem(ListRootUrl, FilePath, 0, 0, 1, 1);
							}
						}
					}
					writer.ZipExportedFiles(zipFilePath);
				}
                else if (!ExportSettings.Metadata.CreateMetadataFile)
                {
                    lastResponse = ExportStrings.bjj();
                    WriteCompletedItem();
                    AddOrUpdateItem(ListRootUrl, FilePath, 1, 1, 0.0, 0.0);
                }
            }
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjl(), ex.Message);
			}
			finally
			{
				if (writer != null)
				{
					writer.Dispose();
				}
			}
			return result;
		}

		/// <summary>
		/// Saves each attachment of a job as a separate file under exportPath or an optional
		/// saved-search subfolder of it, handling name clashes through the masking and overwrite
		/// options. Returns the saved paths joined together, each followed by a fixed separator
		/// string, and adds one to exportedCount per saved file. Failures for a single attachment
		/// are logged and the loop continues.
		/// </summary>
		private string ExportAttachmentFiles(ExportJob job, string exportPath, ref int exportedCount)
		{
			string result = string.Empty;
			bool flag = false;
			bool flag2 = false;
			AttachmentItem attachment = null;
			DateTime createdDate = DateTime.Now;
			DateTime modifiedDate = DateTime.Now;
            ContentLength = 0.0;
            exportPath = exportPath.TrimEnd(new char[]
			{
			});
			try
			{
				if (job.GetAttachments() != null && job.GetAttachments().GetNames().Count > 0)
				{
					createdDate = job.GetCreated();
					modifiedDate = job.GetModified();
                    if (job.GetList().GetBaseTemplate() == 108)
                    {
                        FSObjType = 0;
					}
					if (!DirectoryHelper.Exists(exportPath))
					{
						DirectoryHelper.Create(exportPath);
					}
					if (!string.IsNullOrEmpty(this.savedSearchFolderName.Trim()))
					{
						string text = this.FormatFieldValueForFileName(job.GetProperties(), this.savedSearchFolderName.Trim());
						exportPath = exportPath + ExportStrings.ι() + text;
						if (!DirectoryHelper.Exists(exportPath))
						{
							DirectoryHelper.Create(exportPath);
						}
					}
					foreach (string attachmentName in job.GetAttachments().GetNames())
					{
                        try
						{
							// Both flags are reset for each attachment so that each status row
							// reflects only its own attempt.
							flag = false;
							flag2 = false;
							attachment = job.GetAttachments().GetAttachment(attachmentName);
							ListRootUrl = attachment.GetTitle();
							ItemNumber = ToRoundedKilobytes(Convert.ToInt64(attachment.GetProperties()[ExportStrings.anz()]));
							rdsContentLength = ItemNumber.ToString();
                            TotalContentLength += ItemNumber;
							CurrentItemSize = ItemNumber;
							string text = Path.Combine(exportPath, attachment.GetName());
							// On a name clash with masking enabled, the target becomes the
							// alternate name followed by what remains of the original name once
							// the text before the last separator is removed, so the trailing part
							// of the name is kept.
							if (FileHelper.Exists(text) && ExportSettings.FileOptions.FileMaskingOption)
							{
								string text2 = this.BuildAlternateFileName(job, text);
								int separatorIndex = attachment.GetName().LastIndexOf(ExportStrings.aoy());
								string text3 = separatorIndex >= 0 ? attachment.GetName().Remove(separatorIndex) : attachment.GetName();
								string text4 = attachment.GetName().Replace(text3, "");
								text = Path.Combine(exportPath, text2 + text4);
							}
							FilePath = text;
                            TotalBytes += (ulong)attachment.GetSize();
							// A file that still exists is written only when overwriting is
							// allowed. Otherwise the attachment gets error code 2, and
							// ReportItemStatus is cleared so that ExportItem does not write its
							// own row.
							if (!FileHelper.Exists(text) || ExportSettings.FileOptions.FileOverWriteOption)
							{
								// flag2 marks that a write was attempted, which lets the finally
								// block tell a failed write from a skip.
								flag = this.SaveFileContent(text, attachment, createdDate, modifiedDate, null);
								flag2 = true;
								if (flag)
								{
									if ((int)ExportConfig.GetSite().GetVersion().GetVersionFamily() > 1)
									{
										rdsContentLength = ItemNumber.ToString();
                                        TotalContentLength += ItemNumber;
										CurrentItemSize = ItemNumber;
                                        TotalBytes += (ulong)ItemNumber;
									}
									ContentLength += Convert.ToInt64(attachment.GetProperties()[ExportStrings.anz()]);
								}
							}
							else
							{
								ReportItemStatus = false;
								itemErrorCode = 2;
								lastResponse = ExportStrings.τ();
							}
							if (flag)
							{
								result = result + text + ExportStrings.ayo();
								exportedCount++;
							}
						}
						catch (Exception ex)
						{
							ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bji(), ex.Message);
						}
						finally
						{
							WriteCompletedItem();
							if (flag2 && !flag)
							{
								AddOrUpdateItem(ListRootUrl, FilePath, 0, 0, 0.0, 0.0);
							}
							else
							{
								AddOrUpdateItem(ListRootUrl, FilePath, 0, 0, 1, 1);
							}
						}
					}
				}
				else if (!ExportSettings.Metadata.CreateMetadataFile)
				{
					lastResponse = ExportStrings.bjj();
					WriteCompletedItem();
					AddOrUpdateItem(ListRootUrl, FilePath, 1, 1, 0.0, 0.0);
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bji(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Fills the configured alternate file name template by replacing tokens with the list
		/// name, site name, current time, task name, version, modified and created dates, and the
		/// original file name without extension. If the counter token is present, it tries 1, 2, 3
		/// and so on until the candidate path in the original directory does not exist; for
		/// example, if the names with 1 and 2 exist, 3 is used. Returns an empty string when no
		/// template is set or an exception was logged.
		/// </summary>
		private string BuildAlternateFileName(ExportJob job, string filePath)
		{
			string text = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(ExportSettings.FileOptions.AlternateFileName))
				{
					text = ExportSettings.FileOptions.AlternateFileName;
					text = text.Replace(ExportStrings.Π(), job.GetList().GetName());
					text = text.Replace(ExportStrings.Ρ(), job.GetSite().GetName());
					text = text.Replace(ExportStrings.Σ(), DateTime.Now.ToString(ExportStrings.Τ()));
					text = text.Replace(ExportStrings.Υ(), ExportSettings.GetTaskName());
					text = text.Replace(ExportStrings.Ϊ(), job.GetVersion().ToString());
					text = text.Replace(ExportStrings.Ψ(), job.GetModified().ToString(ExportStrings.Χ()));
					text = text.Replace(ExportStrings.Φ(), job.GetCreated().ToString(ExportStrings.Χ()));
					text = text.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(filePath));
					if (text.Contains(ExportStrings.Ϋ()))
					{
						int num = 1;
						// The counter token is first swapped for an intermediate placeholder, so
						// each try replaces that placeholder in the unchanged template.
						text = text.Replace(ExportStrings.Ϋ(), ExportStrings.ά());
						string text2 = text.Replace(ExportStrings.ά(), num.ToString());
						for (string text3 = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(filePath), text2, Path.GetExtension(filePath)); FileHelper.Exists(text3); text3 = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(filePath), text2, Path.GetExtension(filePath)))
						{
							num++;
							text2 = text.Replace(ExportStrings.ά(), num.ToString());
						}
						text = text2;
					}
				}
            }
            catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.Џ(), ex.Message);
			}
			return text;
		}

		private string ConvertEmailToLogin(string email)
		{
			string text = "";
			try
			{
				if (email.Contains(ExportStrings.bat()))
				{
					string[] array = email.Split(new char[]
					{
						'@'
					});
					// If the domain has no dot, LastIndexOf returns -1 and Substring throws; the
					// exception is logged, and an empty string is sanitized and returned.
					array[1] = array[1].Substring(0, array[1].LastIndexOf('.'));
					text = string.Format(ExportStrings.anj(), array[1], array[0]);
				}
				else
				{
					text = email;
				}
			}
			catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjh(), ex.Message);
			}
			return this.SanitizeFileName2(text);
		}

		/// <summary>
		/// Fills the version file name template with the list name, the current time, a file name
		/// and a version. When a version is given and its file has a value under the checked field,
		/// the file name is either another field's value or the file ref, depending on a fixed
		/// comparison; otherwise the same test runs on the item. The version token gets the item's
		/// version when version is null, else the version id. Returns empty when no template is set
		/// or an exception was logged.
		/// </summary>
		private string BuildVersionFileName(AttachmentItem item, IFileVersion version)
		{
			string text = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(ExportSettings.FileOptions.VersionFileName))
				{
					text = ExportSettings.FileOptions.VersionFileName;
					text = text.Replace(ExportStrings.Π(), item.GetList().GetName());
					text = text.Replace(ExportStrings.Σ(), DateTime.Now.ToString(ExportStrings.Τ()));
					if (version != null && version.GetFile().GetFields()[ExportStrings.κ()] != null)
					{
						if (version.GetFile().GetFields()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
						{
							text = text.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(version.GetFile().GetFields()[ExportStrings.μ()].ToString()));
						}
						else
						{
							text = text.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(version.GetFile().GetFileRef()));
						}
					}
					else if (item.GetFields()[ExportStrings.κ()] != null && item.GetFields()[ExportStrings.κ()].ToString().Equals(ExportStrings.λ()))
					{
						text = text.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(item.GetFields()[ExportStrings.μ()].ToString()));
					}
					else
					{
						text = text.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(item.GetFileRef()));
					}
					if (version == null)
					{
						text = text.Replace(ExportStrings.Ϊ(), item.GetVersion().ToString());
					}
					else {
						text = text.Replace(ExportStrings.Ϊ(), version.GetId().ToString());
					}
				}
            }
            catch (Exception ex)
			{
				ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.Џ(), ex.Message);
			}
			return text;
		}

		/// <summary>
		/// Turns the value of a saved-search column into text usable as a folder name. The column
		/// is matched by display name, case-insensitively, and mapped to its internal name; the
		/// value is then read from fields by that name or by its normalized form. Empty values
		/// become a fixed placeholder, values of matching field types are formatted, and if the
		/// result is not a valid file name, each of the nine reserved characters is replaced with
		/// '-'.
		/// </summary>
		private string FormatFieldValueForFileName(Hashtable fields, string columnName)
		{
			string text = string.Empty;
			string text2 = string.Empty;
			string text3 = ExportStrings.auj();
			try
			{
				if (!string.IsNullOrEmpty(columnName))
				{
					FieldMapping matchedColumn = null;
					foreach (FieldMapping column in ExportConfig.GetSavedSearchColumns())
					{
						if (string.Equals(column.GetDisplayName(), columnName.Trim(), StringComparison.InvariantCultureIgnoreCase))
						{
							matchedColumn = column;
							columnName = matchedColumn.GetInternalName();
							break;
						}
					}
					if (fields.ContainsKey(columnName))
					{
						text = ((fields[columnName] == null) ? "" : fields[columnName].ToString());
					}
					else if (fields.ContainsKey(FieldNameResolver.FieldNameNormalizer.Normalize(columnName)))
					{
						text = ((fields[FieldNameResolver.FieldNameNormalizer.Normalize(columnName)] == null) ? "" : fields[FieldNameResolver.FieldNameNormalizer.Normalize(columnName)].ToString());
					}
					else
					{
						// A missing column is logged and text stays empty, so the placeholder
						// below is used.
						ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjd(), new object[]
						{
							ExportStrings.bje(),
							columnName
						});
					}
					if (string.IsNullOrEmpty(text.Trim()))
					{
						text = ExportStrings.bjf();
					}
					else
					{
						try
						{
							if (matchedColumn != null)
							{
								columnName = matchedColumn.GetInternalName();
								text2 = matchedColumn.GetFieldType();
								// Formatting applies only when the field type matches one of two
								// type strings, or matches a third type whose result type equals
								// the first.
								if (string.Equals(text2, ExportStrings.aig(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(text2, ExportStrings.bgq(), StringComparison.InvariantCultureIgnoreCase) ||
                                    (string.Equals(text2, ExportStrings.aoi(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(matchedColumn.GetResultType(), ExportStrings.aig(), StringComparison.InvariantCultureIgnoreCase)))
								{
									if (matchedColumn.IsPercentage())
									{
										// Percentage values are multiplied by 100 before
										// formatting, so "0.5" becomes 50; unparsable text counts
										// as 0.
										double num = 0.0;
										double.TryParse(text, out num);
										num *= 100.0;
										text = string.Format(ExportStrings.bgt(), num.ToString());
									}
									else
									{
										// The decimals setting comes from a schema attribute and
										// falls back to a default string when the attribute is
										// missing.
										if (matchedColumn.GetSchemaNode().Attributes[ExportStrings.bgu()] != null)
										{
											text3 = matchedColumn.GetSchemaNode().Attributes[ExportStrings.bgu()].Value;
										}
										int num2 = -1;
										double num3 = -1.0;
										if (double.TryParse(text, out num3))
										{
											// With a usable decimals count the value is rounded,
											// so "3.14159" with 2 gives "3.14"; otherwise it is
											// cast to int, so "3.9" gives "3".
											if (int.TryParse(text3.Trim(), out num2) && num2 != -1)
											{
												text = Math.Round(num3, num2).ToString();
											}
											else
											{
												try
												{
													text = ((int)num3).ToString();
                                                }
                                                catch (Exception ex)
                                                {
                                                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bgy(), ex.Message);
                                                }
											}
										}
									}
								}
							}
                        }
                        catch (Exception ex)
                        {
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjg(), ex.Message);
                        }
					}
					char[] array = new char[]
						{
							'/',
							'\\',
							':',
							'*',
							'?',
							'"',
							'<',
							'>',
							'|'
						};
					// Characters are replaced only when ExportPaths.IsValidFileName rejects the
					// trimmed text; for example, "A/B" becomes "A-B".
					if (!ExportPaths.IsValidFileName(text.Trim()))
					{
						char[] array2 = array;
						for (int i = 0; i < array2.Length; i++)
						{
							char oldChar = array2[i];
							text = text.Replace(oldChar, '-');
						}
					}
				}
            }
            catch (Exception ex)
			{
                ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bjd(), ex.Message);
            }
            return text;
		}
	}
}
