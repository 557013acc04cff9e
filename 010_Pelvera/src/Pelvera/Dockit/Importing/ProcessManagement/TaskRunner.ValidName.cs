/*
 * Shortens the name of a folder or file being imported so that it fits the length limits of the
 * target list, which is reached through the shared _list field. The method builds the item's full
 * URL and its site URL from _list.Web.Url. It then picks its limits by whether the request manager
 * reports a 2010 environment. Folder and file truncations set the _isFolderNameTruncated and
 * _isFileNameTruncated fields, and each shortened name is written to the error log.
 */
using System;
using System.Windows.Forms;
using System.Web.Services;


using Microsoft.SharePoint.SoapServer;
using Pelvera.DMS;
using Pelvera.DMS.Security;
using Pelvera.DMS.Web.Domain;
using Pelvera.DMS.Web.Domain.ListOperations;
using Pelvera.DMS.Web.Domain.Permissions;
using Pelvera.DMS.Web.Domain.Security;
using Pelvera.SharePoint.DMS;
using Pelvera.SharePoint.Permissions;





using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.FileSystem.Exceptions;
using Pelvera.XPlica.Exporting;
using Pelvera.Web.Domain.ListOperations;



namespace Pelvera.Dockit.Importing.ProcessManagement
{
	public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
	{
		#region Private Methods
		

		/// <summary>
		/// Returns the name to upload. Folders are cut to 128 characters. Files are first cut to a
		/// name limit (256 on 2010, 128 otherwise) and then cut again if the full URL is too long.
		/// Any exception gives back uploadFileName unchanged.
		/// </summary>
		private string GetValidName(bool isFolder, string uploadFileName,string relativeUrl,string siteRelativeURL)
		{
			string newFileName = uploadFileName;
			// Declared outside the try so the catch can log whatever shortened form had been
			// reached when the failure happened.
			string truncatedFileName = uploadFileName;
			try
			{
				// Both URLs drop their leading '/' before being joined to the web URL. fileURL
				// drives the full-path check, and siteAbsoluteUrl sets the budget in the non-2010
				// branch.
				string fileURL = _list.Web.Url + ApplicationConstants.FORWARDSLASH + relativeUrl.TrimStart('/');
				string siteAbsoluteUrl = _list.Web.Url + ApplicationConstants.FORWARDSLASH + siteRelativeURL.TrimStart('/');
				
				if (isFolder)
				{
					if (_list.Web.RequestManager.is2010Environment()== true)
					{
						if (truncatedFileName.Length > 128)
						{
							_isFolderNameTruncated = true;
							int extratruncatedFileName = truncatedFileName.Length - 128;
							// Keeps exactly the first 128 characters. For example, a 150-character
							// name gives an excess of 22 and Substring(0, 128).
							truncatedFileName = truncatedFileName.Substring(0, truncatedFileName.Length - extratruncatedFileName);
							ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FOLDERS, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FOLDER_NAME_OVERSIZE_10), truncatedFileName);
						}
					}	
					else if (truncatedFileName.Length > 128)
					{
						_isFolderNameTruncated = true;
						int extratruncatedFileName = truncatedFileName.Length - 128;
						truncatedFileName = truncatedFileName.Substring(0, truncatedFileName.Length - extratruncatedFileName);
						ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FOLDERS, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FOLDER_NAME_OVERSIZE), truncatedFileName);
					}
					newFileName = truncatedFileName;
				}
				else
				{
					string extension = string.Empty;
					string truncatedFileNameWithOutextension = uploadFileName;
					// The extension runs from the last dot and includes it, so "a.tar.gz" gives
					// ".gz" and the stem "a.tar". A name with no dot keeps an empty extension and
					// its whole text as the stem.
					if (uploadFileName.IndexOf(".") >= 0)
					{
						extension = truncatedFileName.Substring(truncatedFileName.LastIndexOf("."));
						truncatedFileNameWithOutextension = truncatedFileName.Substring(0, truncatedFileName.LastIndexOf("."));
					}
					if (_list.Web.RequestManager.is2010Environment() == true)
					{
						if (truncatedFileName.Length > 256)
						{
							int extratruncatedFileName = truncatedFileName.Length - 256;
							// Only the stem is shortened. A 300-character name ending ".docx" has
							// an excess of 44, so its 295-character stem becomes 251 characters,
							// giving 256 with the extension.
							truncatedFileName = truncatedFileNameWithOutextension.Substring(0, truncatedFileNameWithOutextension.Length - extratruncatedFileName) + extension;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FILES, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FILE_NAME_OVERSIZE_10), truncatedFileName);
						}
						if(fileURL.Length >250)
						{
							// The name may use whatever is left of 260 after siteRelativeURL. With
							// a 200-character site URL, a 75-character name loses 15 characters
							// from its stem.
							int siteRelativeUrllength = 260 - siteRelativeURL.Length;
							if(siteRelativeUrllength < truncatedFileName.Length)
							{
								int extraFilePathLength = truncatedFileName.Length  - siteRelativeUrllength ;
								// Re-derives the stem from the already shortened name, so the
								// extension taken from the original stays at the end. A name with
								// no dot has an empty extension, so the whole name is the stem.
								truncatedFileNameWithOutextension = truncatedFileName.Substring(0, truncatedFileName.Length - extension.Length);
								truncatedFileName = truncatedFileNameWithOutextension.Substring(0, truncatedFileNameWithOutextension.Length - extraFilePathLength) + extension;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FOLDERS, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FILE_NAME_EXTRAOVERSIZE), truncatedFileName);
							}
						}
					}
					else
					{
						if (truncatedFileName.Length > 128)
						{
							_isFileNameTruncated = true;
							int extratruncatedFileName = truncatedFileName.Length - 128;
							truncatedFileName = truncatedFileNameWithOutextension.Substring(0, truncatedFileNameWithOutextension.Length - extratruncatedFileName) + extension;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FILES, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FILE_NAME_OVERSIZE), truncatedFileName);
						}
						// Runs only when the site URL is under 260, so that the budget computed on
						// the next line stays above zero.
						if (fileURL.Length > 260 && siteAbsoluteUrl.Length < 260)
						{
							int siteRelativeUrllength = 260 - siteAbsoluteUrl.Length;
							if (truncatedFileName.Length > siteRelativeUrllength)
							{
								int extraFilePathLength = truncatedFileName.Length - siteRelativeUrllength;
								truncatedFileNameWithOutextension = truncatedFileName.Substring(0, truncatedFileName.Length - extension.Length);
								truncatedFileName = truncatedFileNameWithOutextension.Substring(0, truncatedFileNameWithOutextension.Length - extraFilePathLength) + extension;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FOLDERS, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.FILE_NAME_EXTRAOVERSIZE), truncatedFileName);
							}
						}
					}
					newFileName = truncatedFileName;
				}

			}
			catch (Exception exception)
			{
                // Reached when a stem is shorter than the amount to remove, which makes Substring
                // throw, or when an input is null. The original name is returned untouched in
                // either case.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this, SchedulerMessages.PROCESS_DOCUMENT_FOLDERS, Pelvera.DMS.Resources.PelveraResMgrLCIDNeutral.GetString(SchedulerMessages.TRUNCATE_EXCEPTION), truncatedFileName,exception.Message);
				newFileName = uploadFileName;
			}
			return newFileName;
		}
		#endregion
	}
}
