/*
 * Pushes migrated system metadata (approval status, created and modified dates, created and
 * modified users, discussion last-updated date) onto SharePoint files, list items and folders. The
 * values come from fields of this partial class, such as approvalStatus, createdUtc, itemCreated,
 * defaultWebTitle and the folder fields, which must be set before these methods run. Each update
 * path starts an SPMetadataUpdateDetails at UpdateNone, ORs in one flag per requested kind of
 * change, and sends it through ViewUpdater. Depending on the server version family and which
 * services are enabled, it may instead use UpdateFileMetadata, ApplyMetadata or a hand-built XML
 * POST. ProcessItemEvents runs a create, finalize, then approve-or-publish sequence on 2007
 * servers, and restores the shared progress and error fields afterwards.
 */
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using Logging;
using Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
	public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
	{
		/// <summary>
		/// Builds the details for a file item but does not send them. The caller gets UpdateType
		/// UpdateNone when ViewUpdater is null or has neither the metadata nor the legacy service
		/// enabled, so testing for UpdateNone tells it to skip the call. SuppressVersion is copied
		/// from the suppressVersion field here, whereas UpdateItemMetadata and UpdateFolderMetadata
		/// force it to true.
		/// </summary>
		private SPMetadataUpdateDetails BuildItemUpdateDetails(FileItem item)
		{
			SPMetadataUpdateDetails details = null;
			try
			{
				details = new SPMetadataUpdateDetails();
				// Starting from UpdateNone lets every later block add its flag with |= without
				// clearing flags set by earlier blocks.
				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				details.SuppressVersion = suppressVersion;
				details.AllowUnsafeUpdates = ExportConfig.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
				if (!(ViewUpdater == null) && (ViewUpdater.IsMetadataServiceEnabled || ViewUpdater.IsLegacyServiceEnabled))
				{
					// Approval status is sent only when the site has content approval on and the
					// template is not set to RestoreOriginalValues. approvalAuthor travels in
					// Comment.
					if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
						details.ApprovalStatusType = approvalStatus;
						details.Comment = approvalAuthor;
					}
					if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
					{
						// A single UpdateSystemDates flag covers both dates. SystemDateUpdateType
						// then says which of created and modified is actually applied.
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
						if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
							// A createdUtc equal to DateTime.MinValue, such as an unset
							// default(DateTime), means no UTC value exists. In that case the local
							// itemCreated is sent and marked Local; otherwise createdUtc is sent
							// and marked Utc.
							if (createdUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.CreatedKind = SPSystemDateTimeKind.Local;
								details.Created = itemCreated;
							}
							else
							{
								details.CreatedKind = SPSystemDateTimeKind.Utc;
								details.Created = createdUtc;
							}
						}
						if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
							// Same fallback as for the created date: modifiedUtc at MinValue
							// selects the local itemModified.
							if (modifiedUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.ModifiedKind = SPSystemDateTimeKind.Local;
								details.Modified = itemModified;
							}
							else
							{
								details.ModifiedKind = SPSystemDateTimeKind.Utc;
								details.Modified = modifiedUtc;
							}
						}
					}
					// Users are sent if either name differs from NoUser. defaultWebTitle always
					// fills CreatedBy and defaultListTitle always fills ModifiedBy, and the flags
					// below choose which of the two the server applies.
					if (defaultWebTitle != Strings.NoUser() || defaultListTitle != Strings.NoUser())
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
						if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy && ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						else if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
						}
						else
						{
							// This else covers ImportFileModifiedBy on its own, and also the case
							// where neither import flag is set.
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						details.CreatedBy = defaultWebTitle;
						details.ModifiedBy = defaultListTitle;
					}
				}
			}
			catch (Exception ex)
			{
				// Resetting to UpdateNone discards any flags set before the exception, so a caller
				// that checks UpdateType sends nothing half-built.
				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.MetadataUpdateError(), Strings.MetadataMethodName(), ex.Message);
			}
			return details;
		}

		/// <summary>
		/// Acts only on SharePoint 2007 servers; on any other version family it returns true
		/// without touching the file. When processEvents or versioning is on, it creates the file
		/// if needed, finalizes it, and then runs the approval or publish step. If a step fails for
		/// a newly created file, it runs the upload step. Without events or versioning, only an
		/// already-created file gets the approval step.
		/// </summary>
		private bool ProcessItemEvents(DocumentFile file)
		{
			bool result = true;
			if (SiteSettings.GetWeb().GetServer().GetVersionFamily() == SPVersionFamily.Sharepoint2007)
			{
				if (processEvents || SiteSettings.IsVersioningEnabled())
				{
					bool isNewItem = true;
					// Snapshots of the shared progress and error fields. The finally block below
					// writes them back so this sequence does not leave its own index, action or
					// error behind for the caller.
					int savedIndex = currentIndex;
					string savedError = lastError;
					string savedAction = currentAction;
					try
					{
						if (!file.IsCreated())
						{
							savedError = lastError;
							// lastError is saved before and restored after RunCreateStep, so an
							// error message written by the create step does not replace the
							// earlier one.
							result = RunCreateStep(file);
							lastError = savedError;
							file.ResetStatus();
						}
						else
						{
							// The file existed before this call. isNewItem stays false, so the
							// failure paths below never rerun the upload step for it.
							isNewItem = false;
						}
					}
					catch (Exception ex)
					{
						result = false;
						ExportLogger.GetInstance().WriteToLog(Strings.EventLogSource(), Strings.CreateStepError(), ex.Message);
					}
					// Creation failed or threw. This return happens before the second try block,
					// so its finally does not run on this path.
					if (!file.IsCreated())
					{
						return result;
					}
					try
					{
						string approvalState = Strings.DefaultValue();
						string finalizeMessage = Strings.DefaultValue();
						bool stepSucceeded = true;
						// The snapshot is retaken after the create step, so the finally block
						// restores the values as they stood after creation.
						savedIndex = currentIndex;
						savedAction = currentAction;
						savedError = lastError;
						if (FinalizeItem(file, out approvalState, out finalizeMessage))
						{
							// When mapped columns exist, each one whose exact name appears among
							// the file's field values is rewritten with FieldValuePrefix in front.
							// The item is then finalized again so the rewritten values are
							// applied. For example, a mapped column whose current value is V
							// becomes FieldValuePrefix followed by V.
							if (fieldMappingList.Count > 0)
							{
								NameValueCollection fieldValues = file.GetFieldValues();
								if (fieldValues != null && fieldValues.Count > 0)
								{
									string[] allKeys = fieldValues.AllKeys;
									foreach (ColumnDefinition column in fieldMappingList)
									{
										if (Array.IndexOf(allKeys, column.GetName()) > -1)
										{
											file.SetFieldValue(column.GetName(), Strings.FieldValuePrefix() + fieldValues[column.GetName()]);
										}
									}
								}
								// A failed second finalize is only logged with the file URL. It
								// does not change result or stepSucceeded.
								if (!FinalizeItem(file, out approvalState, out finalizeMessage))
								{
									ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.FinalizeRetryError(), Strings.FinalizeMethodName(), file.GetUrl());
								}
							}
							// The comparison ignores case and uses the invariant culture. If
							// approvalState equals defaultApprovalState, the approval step runs;
							// any other state runs the publish step.
							stepSucceeded = ((string.Compare(defaultApprovalState, approvalState, ignoreCase: true, CultureInfo.InvariantCulture) != 0) ? RunPublishStep(file) : RunApprovalStep(file));
						}
						else
						{
							result = false;
							// Appending lastError to currentListTitle makes it non-empty, which
							// the finally block turns into hasPendingErrors.
							currentListTitle = AppendMessage(currentListTitle, lastError);
							if (isNewItem)
							{
								// Only a file created by this call gets the upload step as
								// recovery after a failed finalize.
								RunUploadStep(file);
							}
						}
						if (!stepSucceeded)
						{
							result = false;
							if (isNewItem)
							{
								currentListTitle = AppendMessage(currentListTitle, lastError);
								RunUploadStep(file);
							}
						}
					}
					catch (Exception ex)
					{
						result = false;
						ExportLogger.GetInstance().WriteToLog(Strings.EventLogSource(), Strings.EventProcessingError(), ex.Message);
					}
					finally
					{
						currentIndex = savedIndex;
						currentAction = savedAction;
						lastError = savedError;
						// hasPendingErrors only ever goes from false to true here. Once set, later
						// successful files do not clear it.
						hasPendingErrors = hasPendingErrors || currentListTitle != string.Empty;
						file.ResetStatus();
					}
				}
				else if (file.IsCreated())
				{
					// Without event processing or versioning, an existing file only gets the
					// approval step. A file that is not yet created is left untouched and the
					// method returns true.
					result = RunApprovalStep(file);
					file.ResetStatus();
				}
			}
			return result;
		}

		/// <summary>
		/// Returns the first source URL it finds, or an empty string. If the item carries its own
		/// non-empty source URL, that URL wins, unless it equals InvalidSourceUrl (ignoring case),
		/// in which case the result is empty and no other key is tried. Otherwise it probes
		/// property and attribute keys in a fixed order.
		/// </summary>
		private string ResolveSourceUrl(FileItem item)
		{
			string result = string.Empty;
			if (!string.IsNullOrEmpty(item.GetSourceUrl()))
			{
				if (!string.Equals(item.GetSourceUrl(), Strings.InvalidSourceUrl(), StringComparison.InvariantCultureIgnoreCase))
				{
					result = item.GetSourceUrl();
				}
			}
			else
			{
				try
				{
					// SourceUrlKey is consulted first only for lists whose template type is 108.
					// For every other list it is skipped, and the order OriginalUrlKey, UrlKey,
					// then the attribute key applies.
					if (item.GetList().GetTemplateType() == 108 && item.GetProperties() != null && item.GetProperties().Contains(Strings.SourceUrlKey()))
					{
						result = item.GetProperties()[Strings.SourceUrlKey()].ToString();
					}
					else if (item.GetProperties() != null && item.GetProperties().Contains(Strings.OriginalUrlKey()))
					{
						result = item.GetProperties()[Strings.OriginalUrlKey()].ToString();
					}
					else if (item.GetProperties() != null && item.GetProperties().Contains(Strings.UrlKey()))
					{
						result = item.GetProperties()[Strings.UrlKey()].ToString();
					}
					else if (item.GetAttributes() != null && item.GetAttributes().Contains(Strings.AttributeUrlKey()))
					{
						result = item.GetAttributes()[Strings.AttributeUrlKey()].ToString();
					}
				}
				catch (Exception ex)
				{
					// Any exception while reading properties is logged and swallowed, so the
					// caller gets whatever result held at that point, normally the empty string.
					ExportLogger.GetInstance().WriteToLog(Strings.UrlLogSource(), Strings.SourceUrlError(), ex.Message);
				}
				finally
				{
					item = null;
				}
			}
			return result;
		}

		/// <summary>
		/// Applies file metadata along one of three paths. If the metadata service is on, it builds
		/// and sends details. If not, an approved or publish-needed file on 2013 or later with the
		/// custom service goes through UpdateFileMetadata. Otherwise it posts an XML request to the
		/// custom service. result is never set to false, so every return is true, and failures
		/// surface as exceptions.
		/// </summary>
		private bool SyncFileMetadata(DocumentFile file)
		{
			bool result = true;
			if (ViewUpdater != null && ViewUpdater.IsMetadataServiceEnabled)
			{
				SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
				// Only this file path carries IsFilePublishNeeded into the details; the item and
				// folder builders do not set it.
				details.IsFilePublishNeeded = isPublishNeeded;
				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				details.AllowUnsafeUpdates = ExportConfig.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
				if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues)
				{
					details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
					details.ApprovalStatusType = approvalStatus;
					details.Comment = approvalAuthor;
				}
				if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
				{
					details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
					if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
					{
						details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
						if (createdUtc.CompareTo(DateTime.MinValue) == 0)
						{
							details.CreatedKind = SPSystemDateTimeKind.Local;
							details.Created = itemCreated;
						}
						else
						{
							details.CreatedKind = SPSystemDateTimeKind.Utc;
							details.Created = createdUtc;
						}
					}
					if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
					{
						details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
						if (modifiedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							details.ModifiedKind = SPSystemDateTimeKind.Local;
							details.Modified = itemModified;
						}
						else
						{
							details.ModifiedKind = SPSystemDateTimeKind.Utc;
							details.Modified = modifiedUtc;
						}
					}
				}
				// Unlike BuildItemUpdateDetails, each user is judged on its own and SystemUser is
				// excluded as well as NoUser. For example, if defaultListTitle is SystemUser and
				// defaultWebTitle is a real name, only UpdateCreatedBy is sent. The flag used is
				// PersistSystemUsers, not UpdateSystemUsers.
				if (defaultListTitle != Strings.NoUser() && defaultListTitle != Strings.SystemUser())
				{
					details.UpdateType |= SPMetadataUpdateType.PersistSystemUsers;
					details.SystemUserUpdateType |= SPSystemUserUpdateType.UpdateLastModifiedBy;
					details.ModifiedBy = defaultListTitle;
				}
				if (defaultWebTitle != Strings.NoUser() && defaultWebTitle != Strings.SystemUser())
				{
					details.UpdateType |= SPMetadataUpdateType.PersistSystemUsers;
					details.SystemUserUpdateType |= SPSystemUserUpdateType.UpdateCreatedBy;
					details.CreatedBy = defaultWebTitle;
				}
				// If nothing was requested, no call is made at all.
				if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
				{
					// An approved file under content approval on 2013 or later is sent through
					// UpdateFileMetadata rather than ViewUpdater.
					if (SiteSettings.IsContentApprovalEnabled() && details.ApprovalStatusType == ApprovalStatusType.Approved && SiteSettings.GetWeb().GetServer().GetVersionFamily() >= SPVersionFamily.Sharepoint2013)
					{
						// The current AllowUnsafeUpdates value is remembered, switched on only if
						// it was off, and written back after the update, leaving the request
						// manager as it was found.
						bool allowUnsafeUpdates = SiteSettings.GetWeb().RequestManager.GetAllowUnsafeUpdates();
						if (!allowUnsafeUpdates)
						{
							SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(true);
						}
						UpdateFileMetadata(file);
						SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(allowUnsafeUpdates);
					}
					else
					{
						ViewUpdater.UpdateFileMetadata(file.GetUrl(), details);
					}
				}
			}
			else
			{
				// Because && binds tighter than ||, this reads as (content approval on, not
				// RestoreOriginalValues, and status Approved) or isPublishNeeded. So
				// publish-needed alone is enough to reach the version check.
				if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues && approvalStatus == ApprovalStatusType.Approved || isPublishNeeded)
				{
					if (SiteSettings.GetWeb().GetServer().GetVersionFamily() >= SPVersionFamily.Sharepoint2013 && ViewUpdater != null && ViewUpdater.IsCustomServiceEnabled)
					{
						bool allowUnsafeUpdates = SiteSettings.GetWeb().RequestManager.GetAllowUnsafeUpdates();
						if (!allowUnsafeUpdates)
						{
							SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(true);
						}
						UpdateFileMetadata(file);
						SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(allowUnsafeUpdates);
						// Returning here skips the custom-service POST below, so the file is
						// updated only once.
						return result;
					}
				}
				if (ViewUpdater != null && ViewUpdater.IsCustomServiceEnabled)
				{
					HttpWebRequest httpWebRequest = null;
					HttpWebResponse httpWebResponse = null;
					string errorMessage = string.Empty;
					try
					{
						Stream requestStream = null;
						Stream stream = null;
						StreamReader streamReader = null;
						// The endpoint is the file's web URL with MetadataServicePath appended.
						// Credentials come from ClientContextFactory2, which then prepares the
						// request further.
						httpWebRequest = (HttpWebRequest)WebRequest.Create(file.GetWeb().GetUrl() + Strings.MetadataServicePath());
						httpWebRequest.ContentType = Strings.XmlContentType();
						httpWebRequest.Headers.Add(Strings.SoapActionHeader(), Strings.XmlContentType());
						httpWebRequest.Method = Strings.PostMethod();
						httpWebRequest.Credentials = ClientContextFactory2.GetCredentials();
						ClientContextFactory2.PrepareRequest(httpWebRequest);
						// Each value stays an empty string unless its setting below asks for it,
						// so unrequested fields go out empty in the request body.
						string approvalStatusText = "";
						string approvalComment = string.Empty;
						string createdKind = "";
						string createdText = "";
						string modifiedKind = "";
						string modifiedText = "";
						string modifiedBy = "";
						string createdBy = "";
						if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues)
						{
							// The approval status is sent as the integer value of its enum.
							int statusValue = (int)approvalStatus;
							approvalStatusText = statusValue.ToString();
							approvalComment = approvalAuthor;
						}
						if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
						{
							if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
							{
								// Local dates go out with an empty kind and UTC dates with
								// UtcKind. Both are formatted with DateTime.ToString(), which
								// follows the current culture.
								if (createdUtc.CompareTo(DateTime.MinValue) == 0)
								{
									createdKind = "";
									createdText = itemCreated.ToString();
								}
								else
								{
									createdKind = Strings.UtcKind();
									createdText = createdUtc.ToString();
								}
							}
							if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
							{
								if (modifiedUtc.CompareTo(DateTime.MinValue) == 0)
								{
									modifiedKind = "";
									modifiedText = itemModified.ToString();
								}
								else
								{
									modifiedKind = Strings.UtcKind();
									modifiedText = modifiedUtc.ToString();
								}
							}
						}
						if (defaultListTitle != Strings.NoUser() && defaultListTitle != Strings.SystemUser())
						{
							modifiedBy = defaultListTitle;
						}
						if (defaultWebTitle != Strings.NoUser() && defaultWebTitle != Strings.SystemUser())
						{
							createdBy = defaultWebTitle;
						}
						// The URL, user names and approval comment pass through
						// SecurityElement.Escape, so characters such as & or < become XML
						// entities. The web id, dates, kinds and status are inserted unescaped.
						// The last argument is DefaultValue only when a publish is needed.
						byte[] buffer = Encoding.UTF8.GetBytes(string.Format(Strings.MetadataRequestFormat(), file.GetWeb().GetId(), System.Security.SecurityElement.Escape(file.GetUrl()), System.Security.SecurityElement.Escape(createdBy), System.Security.SecurityElement.Escape(modifiedBy), createdKind, createdText, modifiedKind, modifiedText, approvalStatusText, System.Security.SecurityElement.Escape(approvalComment), "", "", "", isPublishNeeded ? Strings.DefaultValue() : ""));
						int remaining = buffer.Length;
						// ContentLength must be set before GetRequestStream is called on an
						// HttpWebRequest.
						httpWebRequest.ContentLength = remaining;
						requestStream = httpWebRequest.GetRequestStream();
						int offset = 0;
						// The body is written in 4096-byte chunks. For example, 10000 bytes go out
						// as 4096, 4096 and then the remaining 1808, after which the loop breaks.
						while (remaining > 0)
						{
							if (remaining > 4096)
							{
								requestStream.Write(buffer, offset, 4096);
								remaining -= 4096;
								offset += 4096;
							}
							else
							{
								requestStream.Write(buffer, offset, remaining);
								break;
							}
						}
						buffer = null;
						// Closing the request stream completes the body before GetResponse sends
						// the request and waits for the reply.
						requestStream.Close();
						httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
						stream = httpWebResponse.GetResponseStream();
						streamReader = new StreamReader(stream);
						// The value extracted from the reply is not used; only an exception from
						// the call changes the outcome.
						ExtractResponseValue(streamReader.ReadToEnd());
					}
					catch (Exception ex)
					{
						ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.MetadataServiceError(), ex.Message);
						errorMessage = ex.Message;
					}
					finally
					{
						if (httpWebResponse != null)
						{
							httpWebResponse.Close();
							httpWebResponse = null;
						}
						if (httpWebRequest != null)
						{
							httpWebRequest = null;
						}
						// The exception is rethrown only after the response is closed. It carries
						// just the original message, so the original exception type and stack are
						// not kept.
						if (!string.IsNullOrEmpty(errorMessage))
						{
							throw new Exception(errorMessage);
						}
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Returns an empty string unless both ResponseStartMarker and ResponseEndMarker occur
		/// somewhere in the response. Otherwise it returns the text after the first
		/// ResponseValueMarker, up to the first ResponseEndMarker that follows it.
		/// </summary>
		private string ExtractResponseValue(string response)
		{
			if (response.Contains(Strings.ResponseStartMarker()) && response.Contains(Strings.ResponseEndMarker()))
			{
				int start = response.IndexOf(Strings.ResponseValueMarker()) + Strings.ResponseValueMarker().Length;
				string text = response.Substring(start);
				return text.Substring(0, text.IndexOf(Strings.ResponseEndMarker()));
			}
			return "";
		}

		/// <summary>
		/// Items go through the metadata service only on servers below 2010, with SuppressVersion
		/// forced to true. Otherwise, on a web that supports the client object model, ApplyMetadata
		/// is called with false for a non-folder. When neither applies, nothing is done and true is
		/// returned. Any exception is logged and returns false.
		/// </summary>
		private bool UpdateItemMetadata(FileItem item)
		{
			bool result = true;
			try
			{
				if (ViewUpdater != null && ViewUpdater.IsMetadataServiceEnabled && ItemLookup.GetServer().GetVersionFamily() < SPVersionFamily.Sharepoint2010)
				{
					SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
					details.UpdateType = SPMetadataUpdateType.UpdateNone;
					details.SuppressVersion = true;
					details.AllowUnsafeUpdates = ExportConfig.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
					if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
						details.ApprovalStatusType = approvalStatus;
						details.Comment = approvalAuthor;
					}
					if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
						if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
							if (createdUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.CreatedKind = SPSystemDateTimeKind.Local;
								details.Created = itemCreated;
							}
							else
							{
								details.CreatedKind = SPSystemDateTimeKind.Utc;
								details.Created = createdUtc;
							}
						}
						if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
							if (modifiedUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.ModifiedKind = SPSystemDateTimeKind.Local;
								details.Modified = itemModified;
							}
							else
							{
								details.ModifiedKind = SPSystemDateTimeKind.Utc;
								details.Modified = modifiedUtc;
							}
						}
					}
					// The discussion date is added to SystemDateUpdateType and also sets
					// UpdateSystemDates, so it is sent even when it is the only date requested.
					if (ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
						details.SystemDateUpdateType |= SPSystemDateUpdateType.DiscussionLastUpdated;
						if (discussionLastUpdatedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							details.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
							details.DiscussionLastUpdated = discussionLastUpdated;
						}
						else
						{
							details.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
							details.DiscussionLastUpdated = discussionLastUpdatedUtc;
						}
					}
					// As in BuildItemUpdateDetails, either user differing from NoUser turns on
					// UpdateSystemUsers, and both names are always copied into the details.
					if (defaultWebTitle != Strings.NoUser() || defaultListTitle != Strings.NoUser())
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
						if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy && ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						else if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
						}
						else
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						details.CreatedBy = defaultWebTitle;
						details.ModifiedBy = defaultListTitle;
					}
					// ViewUpdater is called only when at least one flag was added.
					if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
					{
						ViewUpdater.UpdateItemMetadata(item, details);
					}
				}
				else if (item.GetWeb().SupportsClientObjectModel())
				{
					ApplyMetadata(item, false);
				}
			}
			catch (Exception ex)
			{
				result = false;
				ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.MetadataUpdateError(), Strings.MetadataMethodName(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Returns true without doing anything when isFolder is false. It uses the folder-specific
		/// settings and the folder date and user fields. result is never changed, and exceptions
		/// are not caught here, so they reach the caller.
		/// </summary>
		private bool UpdateFolderMetadata(FileItem item, bool isFolder)
		{
			bool result = true;
			if (isFolder)
			{
				if (ViewUpdater != null && ViewUpdater.IsMetadataServiceEnabled && SiteSettings.GetWeb().GetServer().GetVersionFamily() < SPVersionFamily.Sharepoint2010)
				{
					SPMetadataUpdateDetails details = new SPMetadataUpdateDetails();
					details.UpdateType = SPMetadataUpdateType.UpdateNone;
					details.IsFolder = true;
					details.SuppressVersion = true;
					details.AllowUnsafeUpdates = ExportConfig.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;
					if (SiteSettings.IsContentApprovalEnabled() && ColumnMappingTemplate.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.RestoreOriginalValues)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
						details.ApprovalStatusType = approvalStatus;
						details.Comment = approvalAuthor;
					}
					// Here the discussion date is part of the same condition, so requesting only
					// that date still sets UpdateSystemDates.
					if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate || ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
						if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
							// A folderCreatedUtc at DateTime.MinValue falls back to the local
							// folderCreated; folderModified and the discussion date follow the
							// same rule below.
							if (folderCreatedUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.CreatedKind = SPSystemDateTimeKind.Local;
								details.Created = folderCreated;
							}
							else
							{
								details.CreatedKind = SPSystemDateTimeKind.Utc;
								details.Created = folderCreatedUtc;
							}
						}
						if (ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
							if (folderModifiedUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.ModifiedKind = SPSystemDateTimeKind.Local;
								details.Modified = folderModified;
							}
							else
							{
								details.ModifiedKind = SPSystemDateTimeKind.Utc;
								details.Modified = folderModifiedUtc;
							}
						}
						if (ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.DiscussionLastUpdated;
							if (discussionLastUpdatedUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
								details.DiscussionLastUpdated = discussionLastUpdated;
							}
							else
							{
								details.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
								details.DiscussionLastUpdated = discussionLastUpdatedUtc;
							}
						}
					}
					// Either folder user differing from NoUser sends both names. The Import flags
					// below decide which one is applied, with ModifiedBy as the fallback.
					if (folderCreatedBy != Strings.NoUser() || folderModifiedBy != Strings.NoUser())
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
						if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy && ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						else if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
						}
						else
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						details.CreatedBy = folderCreatedBy;
						details.ModifiedBy = folderModifiedBy;
					}
					if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
					{
						if (SiteSettings.IsContentApprovalEnabled() && details.ApprovalStatusType == ApprovalStatusType.Approved && SiteSettings.GetWeb().GetServer().GetVersionFamily() >= SPVersionFamily.Sharepoint2013)
						{
							// AllowUnsafeUpdates is enabled only for the duration of ApplyMetadata
							// and then set back to its previous value.
							bool allowUnsafeUpdates = SiteSettings.GetWeb().RequestManager.GetAllowUnsafeUpdates();
							if (!allowUnsafeUpdates)
							{
								SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(true);
							}
							ApplyMetadata(item, true);
							SiteSettings.GetWeb().RequestManager.SetAllowUnsafeUpdates(allowUnsafeUpdates);
						}
						else
						{
							// The details carry IsFolder true, so ViewUpdater gets the same call
							// as for items but marked as a folder.
							ViewUpdater.UpdateItemMetadata(item, details);
						}
					}
				}
				else if (item.GetWeb().SupportsClientObjectModel())
				{
					// On servers of 2010 or later, or without the metadata service, a folder on a
					// web that supports the client object model is updated through ApplyMetadata
					// with the folder flag set.
					ApplyMetadata(item, true);
				}
			}
			return result;
		}
	}
}
