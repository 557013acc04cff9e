/*
 * Picks the content type each exported file, list item or folder should get on the target list,
 * copies metadata values into metadata row collections, and writes folder rows with one report
 * entry per folder. The SetContentType overloads choose a name from the task options and pass it
 * to the matching SetContentTypeByName. That method stores the match in the shared
 * currentContentType field and returns error text, which becomes contentTypeError and
 * hasContentTypeError. WriteReportLog reads currentContentType to decide which fields to check, so
 * content type selection should run before the property setters for the same item.
 * SetApprovalStatus fills approvalStatus, which GetMetadataUpdateDetails later packs together with
 * cached dates and users into an SPMetadataUpdateDetails.
 */
using System;
using System.Text;
using System.Collections.Specialized;
using Pelvera.XPlica.Models;
using Pelvera.XPlica.Exporting.FileStore.Read;
using Pelvera.XPlica.Exporting.FileStore.Write;
using Pelvera.XPlica.PermissionManagement;
using Pelvera.XPlica.Exporting.PropertyManagement;
using Pelvera.XPlica.Exporting.VersionManagement;
using Pelvera.XPlica.Exporting.LookupManagement;
using Pelvera.XPlica.Exporting.FileManagement;
using Pelvera.XPlica.Exporting.IdleTimer;
using Pelvera.XPlica.Exporting.ListManagement;
using Pelvera.Office.SharePoint.Remoting.FileManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement.ListManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using System.Globalization;
using Pelvera.XPlica.Exporting.TaskManagement;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;
using System.IO;
using System.Data;
using System.Security.Principal;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region Private Methods

		/// <summary>
		/// Records the outcome of one field's validation. For metadata drop-down and lookup-file
		/// fields that have an entry in taskContext.ChoiceFields, each new value is added to that
		/// field's collection. Other fields, except Number and Currency, get only the empty-value
		/// check. Number and Currency fields, and drop-down or lookup-file fields without a
		/// ChoiceFields entry, get neither. Because the finally block appends errMsg, the
		/// validation message reaches comments even when the body throws.
		/// </summary>
		private void WriteReportLog(QueryFieldProperty property, string SourceValue, string path, string errMsg, StringBuilder comments, ref bool containsErrorsOnFieldSecurityChecks)
		{

			// The field is checked when no content type is selected, or when the selected content
			// type lists the field. Fields outside the current content type are never flagged.
			bool IsSecurityCheck = false;

			try
			{

				if (currentContentType != null)
					IsSecurityCheck = currentContentType.FieldNames.Contains(property.FieldName);
				else
					IsSecurityCheck = true;

				// The ContainsKey test guards the indexer on the next lines, so a choice field
				// with no collection registered falls through to the branches below.
				if ((property.FieldTypeName == QueryFieldTypes.MetadataDropDown || property.FieldTypeName == QueryFieldTypes.LookupFile) && taskContext.ChoiceFields.ContainsKey(property))
				{
					StringCollection stringCollection;

					stringCollection = taskContext.ChoiceFields[property];
					string[] values = null;


					// A value wrapped in the metadata bracket text at both ends is split as quoted
					// values. Anything else is split on the multiple-choice delimiter, and
					// RemoveEmptyEntries drops the gap between two adjacent delimiters. For
					// example, "A", delimiter, delimiter, "B" yields two values.
					if (SourceValue.StartsWith(Pelvera.XPlica.Exporting.Constants.MetadataTextBracket) && SourceValue.EndsWith(Pelvera.XPlica.Exporting.Constants.MetadataTextBracket))
						values = ValueParser.SplitQuotedValues(SourceValue);
					else
						values = SourceValue.Split(new string[] { Pelvera.XPlica.Exporting.Constants.FieldChoiceMultipleDelimiter }, StringSplitOptions.RemoveEmptyEntries);


					foreach (string value in values)
					{
						// Blank or whitespace-only values are skipped. IsLookupColumn compares
						// trimmed values without regard to case, so " red" is not added when "Red"
						// is already present and the collection keeps distinct values.
						if (string.IsNullOrEmpty(value.Trim()) == false)
						{
							if (!IsLookupColumn(stringCollection, value))
								stringCollection.Add(value.Trim());
						}
					}
					values = null;

					if (IsSecurityCheck == true)
					{
						bool flag = false;

						// With no content type selected, a field is checked only if
						// IsFieldNameContainsText is true. With one selected, every field that
						// reached this point (it is in the content type) is checked.
						if (currentContentType == null)
							flag = property.IsFieldNameContainsText();
						else
							flag = true;

						// The bracket text is removed before the emptiness test, so a path made
						// only of bracket markers and spaces counts as empty. An error is raised
						// only when there is also no default value.
						if (flag && property.DefaultValue == string.Empty && path.Replace(Pelvera.XPlica.Exporting.Constants.MetadataTextBracket, "").Trim() == string.Empty)
						{
							// The ref flag is only ever set to true here, so one failing field
							// keeps it true for the rest of the item.
							containsErrorsOnFieldSecurityChecks = true;
							comments.AppendLine(Pelvera.XPlica.Exporting.Constants.ErrorDescriptionInvalidValue + property.Value + Pelvera.XPlica.Exporting.Constants.ErrorDescriptionInvalidValueEnd);
						}
					}
				}
				else if (property.FieldTypeName != QueryFieldTypes.Number && property.FieldTypeName != QueryFieldTypes.Currency)
				{
					if (IsSecurityCheck == true)
					{
						bool flag = false;

						if (currentContentType == null)
							flag = property.IsFieldNameContainsText();
						else
							flag = true;

						// Unlike the choice branch, path must be exactly empty here. Bracket
						// markers are not stripped, so a path holding only brackets passes.
						if (flag && property.DefaultValue == string.Empty && path == string.Empty)
						{
							containsErrorsOnFieldSecurityChecks = true;

							comments.AppendLine(Pelvera.XPlica.Exporting.Constants.ErrorDescriptionInvalidValue + property.Value + Pelvera.XPlica.Exporting.Constants.ErrorDescriptionInvalidValueEnd);

						}
					}
				}



			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetMetadata(string SourceValue)", ex.Message);
			}
			finally
			{

				// A blank line separates errMsg from comments that already hold text, so each
				// message starts on its own line.
				if (errMsg != string.Empty)
				{
					if (comments.Length != 0)
						comments.AppendLine();

					comments.AppendLine(errMsg);
				}


			}

		}

		/// <summary>
		/// Chooses the file content type from FileContentTypeOption. Only the branches that call
		/// SetContentTypeByName assign contentTypeError. Every other branch leaves its previous
		/// value, and that value then feeds hasContentTypeError at the end.
		/// </summary>
		private void SetContentType(FileMetadataRowCollection fileCollector)
		{
			try
			{
				switch (taskDefinition.Metadata.FileContentTypeOption)
				{
					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseDefault:
						// When the list reports no content types, UseDefault leaves
						// currentContentType as it was.
						if (targetList.GetContentTypes() != null && targetList.GetContentTypes().Count > 0)
						{
							currentContentType = targetList.GetContentTypes().GetAt(0);
						}
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.Specified:
						// The name is recorded in UsedContentTypes before the lookup, so names the
						// list does not contain are recorded too.
						AddUsedContentType(taskDefinition.Metadata.FileContentType, ContentTypeSource.Specific);
						contentTypeError = SetContentTypeByName(fileCollector, taskDefinition.Metadata.FileContentType);
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromSharePoint:
						// If the source item has no content type name, only a log entry is written
						// and currentContentType keeps its previous value.
						if (sourceContentTypeName != null)
						{
							AddUsedContentType(sourceContentTypeName, ContentTypeSource.SharePoint);
							contentTypeError = SetContentTypeByName(fileCollector, sourceContentTypeName);
						}
						else
							ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", "Content type is not available in SharePoint for the item '", fileCollector.GetName(), "'.");
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromMetadata:
						if (externalReferenceRow != null)
						{
							// In this branch FileContentType names a column of the external
							// reference row, not a content type. The cell's text is the content
							// type name.
							AddUsedContentType(externalReferenceRow[taskDefinition.Metadata.FileContentType].ToString(), ContentTypeSource.LookupFile);
							contentTypeError = SetContentTypeByName(fileCollector, externalReferenceRow[taskDefinition.Metadata.FileContentType].ToString());
						}
						else if (targetList.GetContentTypes() != null && targetList.GetContentTypes().Count > 0)
						{
							currentContentType = targetList.GetContentTypes().GetAt(0);
						}
						else
							currentContentType = null;
						break;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", ex.Message);
			}

			// This runs after the try/catch, so it is also updated when an exception was logged.
			hasContentTypeError = contentTypeError != string.Empty;
		}

		/// <summary>
		/// Chooses the content type for a list item. When the base template equals 108, the source
		/// item's content type is always used, and any error text from the lookup is discarded so
		/// hasContentTypeError ends false. Other templates follow the same option switch as files.
		/// </summary>
		private void SetContentType(ListMetadataRowCollection listCollector)
		{
			try
			{
				// GetBaseTemplate is compared with the literal 108, and only that template
				// bypasses FileContentTypeOption.
				if (targetList.GetBaseTemplate() == 108)
				{
					if (sourceContentTypeName != null)
					{
						AddUsedContentType(sourceContentTypeName, ContentTypeSource.SharePoint);
						SetContentTypeByName(listCollector, sourceContentTypeName);
						// On this path contentTypeError is cleared even when no matching content
						// type was found.
						contentTypeError = "";
					}
					else
						ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", "Content type is not available in SharePoint for the item '", listCollector.GetName(), "'.");
				}
				else
				{
					switch (taskDefinition.Metadata.FileContentTypeOption)
					{
						case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseDefault:
							if (targetList.GetContentTypes() != null && targetList.GetContentTypes().Count > 0)
							{
								currentContentType = targetList.GetContentTypes().GetAt(0);
							}
							break;

						case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.Specified:
							AddUsedContentType(taskDefinition.Metadata.FileContentType, ContentTypeSource.Specific);
							contentTypeError = SetContentTypeByName(listCollector, taskDefinition.Metadata.FileContentType);
							break;

						case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromSharePoint:
							if (sourceContentTypeName != null)
							{
								AddUsedContentType(sourceContentTypeName, ContentTypeSource.SharePoint);
								contentTypeError = SetContentTypeByName(listCollector, sourceContentTypeName);
							}
							else
								ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", "Content type is not available in SharePoint for the item '", listCollector.GetName(), "'.");
							break;

						case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromMetadata:
							if (externalReferenceRow != null)
							{
								AddUsedContentType(externalReferenceRow[taskDefinition.Metadata.FileContentType].ToString(), ContentTypeSource.LookupFile);
								contentTypeError = SetContentTypeByName(listCollector, externalReferenceRow[taskDefinition.Metadata.FileContentType].ToString());
							}
							else if (targetList.GetContentTypes() != null && targetList.GetContentTypes().Count > 0)
							{
								currentContentType = targetList.GetContentTypes().GetAt(0);
							}
							else
								currentContentType = null;
							break;
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", ex.Message);
			}

			hasContentTypeError = contentTypeError != string.Empty;
		}

		/// <summary>
		/// Chooses the folder content type from FolderContentTypeOption. Unlike files, UseDefault
		/// clears currentContentType instead of taking the list's first type. Both the SharePoint
		/// and metadata branches store the chosen name in the folderContentTypeName field.
		/// </summary>
		private void SetContentType(FolderMetadataRowCollection folderCollector, FolderMetadataRowCollection sourceFolder)
		{
			try
			{
				switch (taskDefinition.Metadata.FolderContentTypeOption)
				{
					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.UseDefault:
						currentContentType = null;
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.Specified:
						AddUsedContentType(taskDefinition.Metadata.FolderContentType, ContentTypeSource.Specific);
						contentTypeError = SetContentTypeByName(folderCollector, taskDefinition.Metadata.FolderContentType);
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromSharePoint:
						// When the source folder has no properties, folderContentTypeName keeps
						// whatever value it already held from an earlier call.
						if (sourceFolder.GetProperties() != null)
							folderContentTypeName = sourceFolder.GetProperties()[SP2007Constants.ContentType].ToString();

						if (folderContentTypeName != null)
						{
							AddUsedContentType(folderContentTypeName, ContentTypeSource.SharePoint);
							contentTypeError = SetContentTypeByName(folderCollector, folderContentTypeName);
						}
						else
						{
							// With no name available, the folder gets no content type and only a
							// log entry records it.
							currentContentType = null;
							ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType()", "Content type is not available in SharePoint for the folder '", folderCollector.GetName(), "'.");
						}
						break;

					case Pelvera.XPlica.Exporting.Model.ContentTypeOptions.FromMetadata:
						if (externalReferenceRow != null)
						{
							folderContentTypeName = externalReferenceRow[taskDefinition.Metadata.FolderContentType].ToString();
							AddUsedContentType(folderContentTypeName, ContentTypeSource.LookupFile);
							contentTypeError = SetContentTypeByName(folderCollector, folderContentTypeName);
						}
						else
							currentContentType = null;
						break;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetContentType(FolderMetadataRowCollection folderCollector, FolderMetadataRowCollection sourceFolder)", ex.Message);
			}

			hasContentTypeError = contentTypeError != string.Empty;
		}

		/// <summary>
		/// Sets checkInComment from CheckInCommentOption. With FromExternalReferenceFile,
		/// CheckInComments names a column of the external reference row. With Specified, it is the
		/// comment text itself. An option not listed leaves the previous comment.
		/// </summary>
		private void SetCheckInComment()
		{
			try
			{
				switch (taskDefinition.FileOptions.CheckInCommentOption)
				{
					case Pelvera.XPlica.Exporting.Model.CheckInCommentOptions.DoNotMigrate:
						checkInComment = "";
						break;

					case Pelvera.XPlica.Exporting.Model.CheckInCommentOptions.FromExternalReferenceFile:
						// If externalReferenceRow is null this throws. The catch logs it and
						// checkInComment keeps its old value.
						checkInComment = externalReferenceRow[taskDefinition.FileOptions.CheckInComments].ToString();
						break;

					case Pelvera.XPlica.Exporting.Model.CheckInCommentOptions.Specified:
						checkInComment = taskDefinition.FileOptions.CheckInComments;
						break;
				}

			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetCheckInCommand()", ex.Message);
			}
		}

		/// <summary>
		/// The first source recorded for a name wins. A later call with the same name but another
		/// ContentTypeSource does not overwrite it.
		/// </summary>
		private void AddUsedContentType(string SourceContentTypeName, ContentTypeSource ContentTypeSource)
		{
			if (!taskContext.UsedContentTypes.ContainsKey(SourceContentTypeName))
				taskContext.UsedContentTypes.Add(SourceContentTypeName, ContentTypeSource);
		}

		/// <summary>
		/// This method is used to write the folder metadata to the SharePoint
		/// and record the result in the report.
		/// </summary>
		/// <param name="sourceFolderMetadataRows"></param>
		/// <param name="targetFolderMetadataRows"></param>
		/// <param name="processIndex">Total sum of the file and folder</param>
		private bool WriteFolderMetadataRows(FolderMetadataRowCollection sourceFolderMetadataRows, FolderMetadataRowCollection targetFolderMetadataRows, double processIndex)
		{

			bool flag = true;
			string errMsg;
			string TargetFileName;
			string SourceFileName;

			TargetFileName = targetFolderMetadataRows.GetName();
			SourceFileName = sourceFolderMetadataRows.GetName();

			// Every report field is reset per folder so nothing carries over from the previous
			// item. UpdateProgress then shows this folder before any work starts.
			reportVersion = Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("NA");
			reportTargetName = TargetFileName;
			reportTargetPath = targetFolderMetadataRows.GetParent().GetName();
			reportSourceName = SourceFileName;
			reportSourcePath = sourceFolderMetadataRows.GetParent().GetName();
			reportStatusCode = 0;
			reportComments = "";
			reportStatus = "";
			reportTime = DateTime.Now;
			UpdateProgress();

			// When FolderContentTypeOption is None or the path check fails, nothing is uploaded or
			// reported. The rows are still disposed, progress still advances, and true is
			// returned.
			if (taskDefinition.Metadata.FolderContentTypeOption != Pelvera.XPlica.Exporting.Model.ContentTypeOptions.None)
				if (isValidPath(sourceFolderMetadataRows, targetFolderMetadataRows))
				{

					reportStatusCode = 1;


					errMsg = string.Empty;

					// An upload is tried only when the version is not excluded and the content
					// type resolved. An excluded version produces neither an upload nor a failure
					// status. A content type error produces the failure status without uploading.
					if (!isVersionExcluded && !hasContentTypeError)
					{
						try
						{
							// UploadOrUpdate's return value becomes the result. An exception
							// forces false and keeps its message for the report.
							flag = sourceFolderMetadataRows.UploadOrUpdate();
						}
						catch (Exception ex)
						{
							flag = false;
							errMsg = ex.Message;
							ErrorLog.GetInstance().WriteToLog("TaskRunner", "WriteFileMetadataRows(FileMetadataRowCollection sourceFileMetadataRows, FileMetadataRowCollection targetFileMetadataRows, double processIndex)", SourceFileName, errMsg);
						}
						finally
						{
							if (flag)
								reportStatus = Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunnerSuccSucces");
							else
							{
								reportStatusCode = -800;
								reportStatus = Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunnerSuccFail");
								// Only an exception supplies errMsg, so a plain false return is
								// reported as failed with no added comment.
								if (errMsg != string.Empty)
									reportComments = AddMetadataComments(errMsg, reportComments);
							}
						}
						// Folder contents are processed after the upload attempt whether it
						// succeeded or not.
						ProcessFolderContents(sourceFolderMetadataRows);

					}
					else if (!isVersionExcluded)
					{
						reportStatusCode = -800;
						reportStatus = Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunnerSuccFail");
					}

					if (writeToErrorFile)
					{
						// The error file is created once, on the first folder that needs it and
						// only if canCreateErrorFile allows it. After that, entries are appended
						// for each folder.
						if (!errorFileCreated && canCreateErrorFile)
						{
							errorFileCreated = true;
							CreateErrorFile();
						}
						WriteErrorFileEntry(externalReferenceRow, errorFilePath);
						reportComments = AddMetadataComments(reportComments, Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_41") + errorFilePath);
					}

					if (hasContentTypeError)
					{
						// A separator is added only when comments already have text that does not
						// end with CommentSeparator, so the content type message never starts with
						// a doubled separator.
						if (reportComments != string.Empty && !reportComments.EndsWith(Pelvera.XPlica.Exporting.Constants.CommentSeparator))
							reportComments += Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_42");

						reportComments = reportComments + Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_43") + contentTypeError;
					}


					// WriteReport emits the report fields set above as this folder's entry.
					WriteReport();
				}

			if (sourceFolderMetadataRows != null)
			{
				// The source rows are disposed on every path. Setting the parameter to null
				// affects only this method's copy of the reference.
				sourceFolderMetadataRows.Dispose();
				sourceFolderMetadataRows = null;
			}

			// ProcessIndex grows by the weight the caller passes in, whether or not the folder was
			// written.
			ProcessIndex += processIndex;
			UpdateProgress();

			return flag;
		}

		/// <summary>
		/// Copies mapped values from one external source row into the folder rows. Columns mapped
		/// to the file name, extension or path pseudo-fields are skipped. Property validation on
		/// the target list is turned off for the loop and restored in finally, even after the early
		/// returns. An exception on one column is logged and the loop moves on to the next column.
		/// </summary>
		private string SetPropertiesFromExternalSource(FolderMetadataRowCollection fileMetadataRows, DataRow row, out bool containsErrorsOnFieldSecurityChecks)
		{


			System.Text.StringBuilder comments = new System.Text.StringBuilder();
			containsErrorsOnFieldSecurityChecks = false;


			try
			{
				targetList.SetPropertyValidation(false);

				foreach (DataColumn column in externalSourceColumns)
				{
					try
					{

						QueryFieldProperty property;

						property = null;

						property = taskContext.ExternalSourceAssociatedFields[column];

						if (property != null && string.Compare(Pelvera.XPlica.Exporting.Constants.FileNameField, property.Value, true, CultureInfo.InvariantCulture) != 0 && string.Compare(Pelvera.XPlica.Exporting.Constants.FileExtensionField, property.Value, true, CultureInfo.InvariantCulture) != 0 && string.Compare(Pelvera.XPlica.Exporting.Constants.FilePathField, property.Value, true, CultureInfo.InvariantCulture) != 0)
						{

							string SourceValue;
							string path;
							string value;
							string errMsg;


							// DataRow column names use '#' where field values use '.', so a field
							// value "a.b" reads column "a#b".
							SourceValue = row[property.Value.Replace('.', '#')].ToString();
							path = string.Empty;
							value = string.Empty;

							// ValidateValue returns an error message and fills path and value.
							// Value is what gets stored, and path drives the empty-value check in
							// WriteReportLog.
							errMsg = property.ValidateValue(SourceValue, ref path, ref value);


							// The validated value is added even when errMsg is non-empty. The
							// message only goes to the comments.
							fileMetadataRows.AddProperty(property.FieldName, value);


							WriteReportLog(property, SourceValue, path, errMsg, comments, ref containsErrorsOnFieldSecurityChecks);

						}

					}
					catch (Exception ex)
					{
						ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetFilePropertiesForAdding(FileMetadataRowCollection fileMetadataRows, DataRow row)", ex.Message);
					}
				}

				// Returns the collected comments, or an empty string when no field produced one.
				if (comments.Length == 0)
					return string.Empty;
				else
					return comments.ToString();

			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetFilePropertiesForAdding(FileMetadataRowCollection fileMetadataRows, DataRow row)", ex.Message);
				return string.Empty;
			}
			finally
			{
				targetList.SetPropertyValidation(true);
			}
		}

		/// <summary>
		/// Copies SharePoint source column values into the folder rows when ExportSharePointColumns
		/// is not None. Date parsing and the user ID query type are switched for SharePoint values,
		/// and finally restores the task's own date and time formats and user ID query type. The
		/// ref flag is never reset here; it only ever becomes true through WriteReportLog.
		/// </summary>
		private string SetSharePointPropertiesForAdding(FolderMetadataRowCollection fileMetadataRows, ref bool containsErrorsOnFieldSecurityChecks)
		{



			System.Text.StringBuilder comments = new System.Text.StringBuilder();

			try
			{

				if (taskDefinition.Metadata.ExportSharePointColumns != ColumnFilteringOptions.None)
				{

					// The date format comes from the source site's locale. For example, "en-US"
					// gives "M/d/yyyy" and "h:mm:ss tt", joined by the SPSpace constant.
					System.Globalization.CultureInfo info = new System.Globalization.CultureInfo(regionalSettings.GetLocaleName(), false);

					targetList.SetDateTimeFormat(info.DateTimeFormat.ShortDatePattern + Pelvera.XPlica.Exporting.Constants.SPSpace + info.DateTimeFormat.LongTimePattern);

					targetList.SetUserIDQueryType(Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.UsingUserIDAndSPBaseTypeAndLastModifiedTime);



					foreach (QueryFieldProperty property in taskContext.SourceLibraryMetadataColumns.Keys)
					{



						// Only source columns that have an entry in MetadataSP2007 are processed.
						// Others are skipped silently.
						if (property != null && MetadataSP2007.ContainsKey(property.FieldName))
						{
							LibraryMetadataColumn sp2007Metadata;
							string TargetValue;
							string path;
							string errMsg;

							sp2007Metadata = (LibraryMetadataColumn)MetadataSP2007[property.FieldName];

							path = string.Empty;
							TargetValue = string.Empty;
							errMsg = string.Empty;

							// A null column value leaves TargetValue, path and errMsg empty. It is
							// still passed to WriteReportLog, so the empty-value check can flag
							// it.
							if (sp2007Metadata.ColumnValue != null)
							{
								TargetValue = property.InvertSpecialCharsTransformation(sp2007Metadata.ColumnValue.ToString());// Removes XML transformation of markup characters (like '<') in the value 
								// The value is first restored from its XML-escaped form, then
								// AssignMetadata writes it and sets path for the report check.
								errMsg = AssignMetadata(fileMetadataRows, property, TargetValue, out path, TaskRunnerCore.AssignMetadataFrom.SharePoint);
							}

							WriteReportLog(property, TargetValue, path, errMsg, comments, ref containsErrorsOnFieldSecurityChecks);

						}

					}

					targetList.SetUserIDQueryType(taskDefinition.Lookup.MetadataUserIDQueryType);
				}

				if (comments.Length == 0)
					return string.Empty;
				else
					return comments.ToString();
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetSP2010FilePropertiesForAdding(FileMetadataRowCollection fileMetadataRows)", ex.Message);
				return string.Empty;
			}
			finally
			{
				targetList.SetDateTimeFormat(taskDefinition.Lookup.DateFormat + Pelvera.XPlica.Exporting.Constants.SPSpace + taskDefinition.Lookup.TimeFormat);
				targetList.SetUserIDQueryType(taskDefinition.Lookup.MetadataUserIDQueryType);
			}
		}

		/// <summary>
		/// Linear search for a value already in the collection, trimming both sides and ignoring
		/// case. For example, [" Red "] with "red" returns true. Each call is linear, so adding n
		/// values one by one takes quadratic time.
		/// </summary>
		private bool IsLookupColumn(StringCollection values, string ColumnValue)
		{
			string column;
			bool returnValue = false;

			ColumnValue = ColumnValue.Trim();

			foreach (string value in values)
			{
				column = value.Trim();

				if (string.Compare(column, ColumnValue, true, CultureInfo.InvariantCulture) == 0)
				{
					returnValue = true;
					break;
				}
			}

			return returnValue;
		}

		/// <summary>
		/// This is called to set the content type.
		/// </summary>
		/// <param name="Name">Content Type name</param>
		private string SetContentTypeByName(FileMetadataRowCollection FileMetadataRowsCollection, string Name)
		{
			string returnValues = "";
			string path = "";
			string value = "";
			try
			{
				// Clearing first means a name that is null or not found leaves no content type
				// selected.
				currentContentType = null;
				if (Name != null)
				{
					// The first list content type whose name matches wins. The search name is
					// trimmed, the list names are not, and case is ignored.
					foreach (ContentType SourceContentType in targetList.GetContentTypes())
					{
						if (string.Compare(SourceContentType.Name, Name.Trim(), true, CultureInfo.InvariantCulture) == 0)
						{
							currentContentType = SourceContentType;

							// Content types whose ID starts with the System constant are still
							// made current, but their fields are not written. A TaskRunner_Desc_14
							// message is returned instead.
							if (!SourceContentType.ID.StartsWith(Pelvera.Office.SharePoint.Remoting.SharePointConstants.System, StringComparison.InvariantCultureIgnoreCase))
							{
								// The name and ID are each converted by their task fields'
								// ValidateValue, and the converted value is stored under that
								// field's name.
								taskContext.ContentTypeField.ValidateValue(SourceContentType.Name, ref path, ref value);
								FileMetadataRowsCollection.AddProperty(taskContext.ContentTypeField.FieldName, value);
								taskContext.ContentTypeIDField.ValidateValue(SourceContentType.ID, ref path, ref value);
								FileMetadataRowsCollection.AddProperty(taskContext.ContentTypeIDField.FieldName, value);
							}
							else
							{
								returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_14"), Name);
							}
							break;
						}
					}

					// No match produces the TaskRunner_Desc_11 message. A null Name skips this and
					// returns an empty string.
					if (currentContentType == null)
						returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_11"), Name);
				}

				return returnValues;

			}
			catch (Exception ex)
			{
				// After an exception the method returns an empty string, so callers treat the
				// lookup as successful.
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "HandleFileMetadataRowsSetContentType(FileMetadataRowCollection FileMetadataRowsCollection, string Name)", ex.Message);
			}
			return "";

		}

		/// <summary>
		/// This is called to set the content type.
		/// </summary>
		/// <param name="Name">Content Type name</param>
		private string SetContentTypeByName(ListMetadataRowCollection ListMetadataRowsCollection, string Name)
		{
			string returnValues = "";
			string path = "";
			string value = "";
			try
			{
				// Same search as the file overload, writing into list item rows. An empty return
				// means success, and a name that is not found yields TaskRunner_Desc_11.
				currentContentType = null;
				if (Name != null)
				{
					foreach (ContentType SourceContentType in targetList.GetContentTypes())
					{
						if (string.Compare(SourceContentType.Name, Name.Trim(), true, CultureInfo.InvariantCulture) == 0)
						{
							currentContentType = SourceContentType;

							if (!SourceContentType.ID.StartsWith(Pelvera.Office.SharePoint.Remoting.SharePointConstants.System, StringComparison.InvariantCultureIgnoreCase))
							{
								taskContext.ContentTypeField.ValidateValue(SourceContentType.Name, ref path, ref value);
								ListMetadataRowsCollection.AddProperty(taskContext.ContentTypeField.FieldName, path);
								taskContext.ContentTypeIDField.ValidateValue(SourceContentType.ID, ref path, ref value);
								ListMetadataRowsCollection.AddProperty(taskContext.ContentTypeIDField.FieldName, path);
							}
							else
							{
								returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_14"), Name);
							}
							break;
						}
					}

					if (currentContentType == null)
						returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_11"), Name);
				}

				return returnValues;
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "HandleFileMetadataRowsSetContentType(FileMetadataRowCollection FileMetadataRowsCollection, string Name)", ex.Message);
			}
			return "";
		}

		/// <summary>
		/// This method is used set the content type to the given file metadata row collection
		/// based on the content type already selected for the item.
		/// </summary>
		/// <param name="FileMetadataRowsCollection"></param>
		private void SetFileContentTypeToItem(FileMetadataRowCollection FileMetadataRowsCollection)
		{

			string path = "";
			string ReturnStringValue = "";

			try
			{
				if (currentContentType != null)
				{
					taskContext.ContentTypeField.ValidateValue(currentContentType.Name, ref path, ref ReturnStringValue);
					FileMetadataRowsCollection.AddProperty(taskContext.ContentTypeField.FieldName, ReturnStringValue);
					taskContext.ContentTypeIDField.ValidateValue(currentContentType.ID, ref path, ref ReturnStringValue);
					FileMetadataRowsCollection.AddProperty(taskContext.ContentTypeIDField.FieldName, ReturnStringValue);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetFileContentTypeToItem(FileMetadataRowCollection fileCollector)", ex.Message);
			}
		}

		/// <summary>
		/// This is called to set the content type.
		/// </summary>
		/// <param name="Name">Content Type name</param>
		private string SetContentTypeByName(FolderMetadataRowCollection FolderMetadataRowsCollection, string Name)
		{
			string returnValues = "";
			string path = "";
			string value = "";
			try
			{
				// Same reset and search as the other overloads, writing into folder rows. Only
				// TaskRunner_Desc_11 reports a name the list does not have.
				currentContentType = null;
				if (Name != null)
				{
					foreach (ContentType SourceContentType in targetList.GetContentTypes())
					{
						if (string.Compare(SourceContentType.Name, Name.Trim(), true, CultureInfo.InvariantCulture) == 0)
						{
							currentContentType = SourceContentType;

							if (SourceContentType.ID.StartsWith(Pelvera.Office.SharePoint.Remoting.SharePointConstants.System, StringComparison.InvariantCultureIgnoreCase))
							{
								taskContext.ContentTypeField.ValidateValue(SourceContentType.Name, ref path, ref value);
								FolderMetadataRowsCollection.AddProperty(taskContext.ContentTypeField.FieldName, value);
								taskContext.ContentTypeIDField.ValidateValue(SourceContentType.ID, ref path, ref value);
								FolderMetadataRowsCollection.AddProperty(taskContext.ContentTypeIDField.FieldName, value);
							}
							else
							{
								returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_15"), Name);
							}
							break;
						}
					}

					if (currentContentType == null)
						returnValues = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner_Desc_11"), Name);
				}
				return returnValues;
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "HandleFolderMetadataRowsSetContentType(FolderMetadataRowCollection FileMetadataRowsCollection, string Name)", ex.Message);
			}
			return "";
		}

		/// <summary>
		/// This method is used to set the approval status from the given source status.
		/// </summary>
		/// <returns>
		/// An error message if the status is not recognized, otherwise an empty string.
		/// </returns>
		private string SetApprovalStatus(string SourceApprovalStatustype, bool FromContentApproval)
		{

			string errMsg = "";

			try
			{
				approvalStatus = SPContentApprovalStatusType.Pending;
				if (!FromContentApproval && targetList.IsMinorVersionEnabled() == true)
					approvalStatus = SPContentApprovalStatusType.Draft;

				if (SourceApprovalStatustype != null)
				{
					if (string.Compare("Approved", SourceApprovalStatustype.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						approvalStatus = SPContentApprovalStatusType.Approved;
					}
					else if (string.Compare("Rejected", SourceApprovalStatustype.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						approvalStatus = SPContentApprovalStatusType.Denied;
					}
					else if (string.Compare("Pending", SourceApprovalStatustype.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						approvalStatus = SPContentApprovalStatusType.Pending;
					}
					else if (string.Compare("Draft", SourceApprovalStatustype.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						approvalStatus = SPContentApprovalStatusType.Draft;
					}
					else if (string.Compare("Scheduled", SourceApprovalStatustype.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						approvalStatus = SPContentApprovalStatusType.Scheduled;
					}
					else
					{
						errMsg = string.Format(Pelvera.XPlica.Exporting.Utility.ResourceManager.GetString("TaskRunner32"), SourceApprovalStatustype);
					}

				}
			}
			catch (Exception ex)
			{
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetApprovalStatus(string SourceApprovalStatustype, bool FromContentApproval)", ex.Message);
			}

			return errMsg;
		}



		/// <summary>
		/// This method is used to get the metadata update details.
		/// </summary>
		/// <returns>
		/// SPMetadataUpdateDetails object if success.
		/// otherwise null.
		/// </returns>
		/// <param name="listCollector">
		/// The collector object that contains the metadata collection.
		/// </param>
		private SPMetadataUpdateDetails GetMetadataUpdateDetails(ListMetadataRowCollection listCollector)
		{
			SPMetadataUpdateDetails spMetadataUpdateDetails = null;

			try
			{
				spMetadataUpdateDetails = new SPMetadataUpdateDetails();

				#region This is here for enable/disable Dates,Users & Approvals
				spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;

				spMetadataUpdateDetails.SuppressVersion = suppressVersion;
				spMetadataUpdateDetails.AllowUnsafeUpdates = taskDefinition.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

				if (siteSettings != null)
					if (siteSettings.CanUpdateSystemMetadata == true)
					{

						#region This bit is for enable/disable Approvals
						// Approval is included only when the list has content approval on and the
						// task asks for it. It uses approvalStatus, so SetApprovalStatus has to
						// run first.
						if (targetList.IsContentApprovalEnabled() == true && taskDefinition.Metadata.FileContentApprovalStatus != Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None)
						{
							spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
							spMetadataUpdateDetails.ApprovalStatusType = approvalStatus;
							spMetadataUpdateDetails.Comment = approvalComment;
						}
						#endregion

						#region This is here for enbale/disable Dates
						if (taskDefinition.Metadata.ImportFileCreatedDate == true || taskDefinition.Metadata.ImportFileModifiedDate == true)
						{
							spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

							if (taskDefinition.Metadata.ImportFileCreatedDate == true)
							{
								spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
								// A UTC value equal to DateTime.MinValue is treated as unset, and
								// the local time is sent with the Local kind instead.
								if (createdUtc.CompareTo(DateTime.MinValue) == 0)
								{
									spMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Local;
									spMetadataUpdateDetails.Created = createdLocal;
								}
								else
								{
									spMetadataUpdateDetails.CreatedKind = SPSystemDateTimeKind.Utc;
									spMetadataUpdateDetails.Created = createdUtc;
								}

							}

							if (taskDefinition.Metadata.ImportFileModifiedDate == true)
							{
								spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
								if (modifiedUtc.CompareTo(DateTime.MinValue) == 0)
								{
									spMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Local;
									spMetadataUpdateDetails.Modified = modifiedLocal;
								}
								else
								{
									spMetadataUpdateDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
									spMetadataUpdateDetails.Modified = modifiedUtc;
								}
							}
						}
						#endregion

						#region This is here for enable/disable Users
						// Users are updated when either name is non-empty. Both flags set selects
						// both updates, CreatedBy alone selects created, and any other
						// combination, including both false, selects last modified. Both names are
						// copied in every case.
						if (createdBy != string.Empty || modifiedBy != string.Empty)
						{
							spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
							if (taskDefinition.Metadata.ImportFileCreatedBy == true && taskDefinition.Metadata.ImportFileModifiedBy == true)
							{
								spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
							}
							else if (taskDefinition.Metadata.ImportFileCreatedBy == true)
							{
								spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;

							}
							else
							{
								spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
							}
							spMetadataUpdateDetails.CreatedBy = createdBy;
							spMetadataUpdateDetails.ModifiedBy = modifiedBy;
						}

						#endregion

					}
				#endregion
			}
			catch (Exception ex)
			{
				// On an exception the request falls back to UpdateNone, so no system metadata is
				// changed.
				spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
				ErrorLog.GetInstance().WriteToLog("TaskRunnerCore", "SetMetadataUpdateDetails(FileMetadataRowCollection fileCollector)", "Set the MetadataUpdateDetails to file. Error in module TaskRunner.SetMetadataUpdateDetails\n\n", ex.Message);
			}

			return spMetadataUpdateDetails;
		}


		#endregion

	}

}
