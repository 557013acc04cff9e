/*
 * Resets the importer's per-item fields to defaults and can fill the dates, name and extension
 * from a folder on disk.
 */
using System;
using System.IO;
using Microsoft.SharePoint.Client;
using Logging;
using Resources;

namespace DocumentImport
{
	public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
	{
		/// <summary>
		/// Leaves no value from an earlier item: flags become false, texts empty or resource
		/// defaults, dates now, and approval Pending.
		/// </summary>
		private void ResetState2()
		{
			this.stateFlag1 = false;
			this.stateFlag2 = false;
			this.stateFlag3 = false;
			this.stateFlag4 = false;
			this.stateFlag5 = false;
			this.stateFlag6 = false;
			this.stateFlag7 = false;
			this.stateFlag8 = false;
			this.fileExtension = "";
			this.fileName = "";
			this.createdDate = DateTime.Now;
			this.modifiedDate = DateTime.Now;
			this.accessedDate = DateTime.Now;
			this.defaultText1 = ResourceStrings.Щ();
			this.text1 = string.Empty;
			this.defaultText2 = ResourceStrings.Щ();
			this.text2 = string.Empty;
			this.text3 = "";
			this.text4 = "";
			this.itemValue = null;
			this.approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
			this.text5 = "";
			this.text6 = "";
		}

		private void ReadDirectoryMetadata(string path)
		{
			this.fileExtension = "";
			this.fileName = "";
			this.createdDate = DateTime.Now;
			this.modifiedDate = DateTime.Now;
			this.accessedDate = DateTime.Now;
			// These stay at MinValue; nothing here reads them from disk.
			this.metadataCreatedDate = DateTime.MinValue;
			this.metadataModifiedDate = DateTime.MinValue;
			// An empty path or a matching source mode keeps the defaults just set.
			if (path != string.Empty && this.sourceMode != ResourceStrings.ª())
			{
				DirectoryInfo directoryInfo;
				try
				{
					directoryInfo = new DirectoryInfo(path);
					this.createdDate = directoryInfo.CreationTime;
					this.modifiedDate = directoryInfo.LastWriteTime;
					this.accessedDate = directoryInfo.LastAccessTime;
					// For a folder named "Docs.v2", Extension is ".v2" and Name is "Docs.v2".
					this.fileExtension = directoryInfo.Extension;
					this.fileName = directoryInfo.Name;
				}
				catch (Exception x)
				{
					// The error is logged, not rethrown; fields set before it keep their new
					// values.
					LogManager.GetLogWriter().WriteToLog(ResourceStrings.blr(), ResourceStrings.csy(), x);
				}
				finally
				{
					directoryInfo = null;
				}
			}
		}
	}
}
