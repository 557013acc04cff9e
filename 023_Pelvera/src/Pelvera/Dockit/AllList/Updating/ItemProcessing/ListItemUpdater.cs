/*
 * Resolves the folder Created By and Modified By users and the folder content type for one list
 * item update, and builds the converted column-value text for a source row. Each resolution takes
 * a value from the configured option (none, fixed, lookup-file row, function, or current/process
 * user) and asks the SharePoint user service for an ID. If that fails during the lookup-table
 * process with template settings loaded, it falls back to the template's alternate value, then the
 * user mapping template, then the domain mapping template. Results go into shared fields such as
 * the resolved IDs, error flags, error messages and isAlternateApplied, which later steps read.
 * GetFileColumnValues walks the mapped columns, reads and converts each value, retries with
 * defaults or mapped users, and collects the output through NormalizeFileContent.
 */
using System.Globalization;
using System.Linq;
using System.Text;
using System.Data;
using System.Collections.Generic;
using System;
using System.Xml.Serialization;
using Microsoft.Win32;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.AllList.Updating.ProcessManagement;

namespace Pelvera.DocKIT.AllList.Updating.ItemProcessing
{
	public partial class ListItemUpdater : UpdateLogic, ISPProcessHostHandler  
	{
		#region [ Private METHODS ]

		#region [ 1)Initialization New from Version 5.3

		/// <summary>
		/// Runs two independent blocks, Created By first and then Modified By, each gated by its
		/// own import flag. Each block resets its own error flag and message first, so results from
		/// a previous item never carry over. For the LookupFile option, the caller must already
		/// have set lookupRow and lookupTable.
		/// </summary>
		private void Update_FolderCreatedBy(UpdateActionEventArgs e)
		{
			if (settings.Metadata.ImportFolderCreatedBy)
			{
				string errorMessage1 = string.Empty;
				int intUserID = 0;
				string dataValue = string.Empty;
				// isAlternateApplied is a shared field that the Modified By block resets again, so
				// after this method returns it reflects only the last block that ran.
				isAlternateApplied = false;
				string adminValue = string.Empty;
				hasCreatedByError = false;
				createdByErrorMessage = string.Empty;

				// A non-empty validation result skips all resolution and goes straight to the else
				// branch at the end, which records it as a created-by error.
				errorMessage1 = ValidateSystemUserColumn(false, true);

				if (string.IsNullOrEmpty(errorMessage1))
				{
					// The None option leaves the name empty and intUserID at 0 with no error, so
					// no fallback runs and the property can still be written below.
					switch (settings.Metadata.FolderCreatedByOptions)
					{
						case SystemUserUpdateOptions.None:
							folderCreatedBy = "";
							break;
						case SystemUserUpdateOptions.Fixed:
							folderCreatedBy = settings.Metadata.FolderCreatedBy;
							// GetUserID returns the ID as text and fills the login by ref; an ID
							// of zero or less counts as not found and produces an error naming the
							// quoted user.
							folderCreatedByID = sharePointHelper.GetUserService().GetUserID(folderCreatedBy, UserIDQueryType.LoginName, ref folderCreatedByLogin);
							intUserID = Convert.ToInt32(folderCreatedByID);
							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg3, StringFormat.Quotes(folderCreatedBy));
							}
							break;
						case SystemUserUpdateOptions.LookupFile:
							// When lookupRow is null this option does nothing: no error, and
							// intUserID stays 0. When the column is missing, the user lookup still
							// runs with the current folderCreatedBy, and a failed lookup replaces
							// the missing-column message.
							if (lookupRow != null)
							{
								if (lookupTable.Columns.Contains(settings.Metadata.FolderCreatedBy))
								{
									folderCreatedBy = lookupRow[settings.Metadata.FolderCreatedBy].ToString();
								}
								else
								{
									errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST1, settings.Metadata.FolderCreatedBy, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST2);
								}
								folderCreatedByID = sharePointHelper.GetUserService().GetUserID(folderCreatedBy, UserIDQueryType.LoginName, ref folderCreatedByLogin);
								intUserID = Convert.ToInt32(folderCreatedByID);
								if (intUserID <= 0)
								{
									errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg3, StringFormat.Quotes(folderCreatedBy));
								}
							}
							break;
						// Any other option, including CurrentUser and ProcessUser, which only the
						// Modified By switch handles, is reported as unsupported.
						default:
							errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg4, settings.Metadata.FolderCreatedByOptions.ToString(), ProcessMessage.ProcessStepMsg5);
							break;
					}

					// adminValue keeps the name resolved from settings, because the user and
					// domain mapping steps below use it as their source key.
					adminValue = folderCreatedBy;

					// The fallback chain runs only for the lookup-table process with template
					// settings present; otherwise the first error stands as it is.
					if (!string.IsNullOrEmpty(errorMessage1) && templateSettings != null && processName == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_TABLE_NAME)
					{
						// When the alternate equals the allow-all marker, no lookup is made: the
						// message names defaultUserName and the result is treated as an applied
						// alternate.
						if (!string.Equals(templateSettings.MetadataSettings.AlternateFolderCreatedBy, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_LOOKUP_ALLOW_ALL, StringComparison.InvariantCultureIgnoreCase))
						{
							// The alternate lookup overwrites folderCreatedByID and the login. On
							// success, dataValue stays empty, the message becomes an informational
							// note, and isAlternateApplied marks it as not an error.
							folderCreatedByID = sharePointHelper.GetUserService().GetUserID(templateSettings.MetadataSettings.AlternateFolderCreatedBy, UserIDQueryType.LoginName, ref folderCreatedByLogin);
							intUserID = Convert.ToInt32(folderCreatedByID);
							if (intUserID <= 0)
							{
								dataValue = string.Concat(ProcessMessage.ProcessStepMsg6, StringFormat.Quotes(templateSettings.MetadataSettings.AlternateFolderCreatedBy));
							}

							if (string.IsNullOrEmpty(dataValue))
							{
								errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG001, templateSettings.MetadataSettings.AlternateFolderCreatedBy, ProcessMessage.ProcessStepMsg7);
								isAlternateApplied = true;
							}
							else
							{
								// When the alternate also fails, the message names both the
								// template's FolderCreatedBy and the alternate, and the mapping
								// steps below then try adminValue.
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg8, templateSettings.MetadataSettings.FolderCreatedBy, ProcessMessage.ProcessStepMsg9, templateSettings.MetadataSettings.AlternateFolderCreatedBy, ProcessMessage.ProcessStepMsg10);
							}
						}
						else
						{
							errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG001, defaultUserName, ProcessMessage.ProcessStepMsg7);
							isAlternateApplied = true;
						}

						// Reaching this point means the alternate lookup left intUserID at zero or
						// less. If no mapping entry's Source matches adminValue
						// case-insensitively, that value stays and the error is rewritten. Only
						// the first matching entry is used.
						if (!string.IsNullOrEmpty(errorMessage1) && !isAlternateApplied)
						{
							permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.UserTemplateName, true, false);
							List<MappingUsers> usersList = permissionsMapping.PermissionsMapping.UsersList;
							string mappedUser = string.Empty;
							foreach (MappingUsers mappingUser_Element in usersList)
							{
								if (string.Equals(mappingUser_Element.Source, adminValue, StringComparison.InvariantCultureIgnoreCase))
								{
									mappedUser = mappingUser_Element.Destination;
									break;
								}
							}

							if (!string.IsNullOrEmpty(mappedUser))
							{
								folderCreatedByID = sharePointHelper.GetUserService().GetUserID(mappedUser, UserIDQueryType.LoginName, ref folderCreatedByLogin);
								intUserID = Convert.ToInt32(folderCreatedByID);
							}

							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg8, adminValue, ProcessMessage.ProcessStepMsg11);
							}
						}

						if (!string.IsNullOrEmpty(errorMessage1) && !isAlternateApplied)
						{
							permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.DomainTemplateName, false, true);
							List<MappingDomains> domainsList = permissionsMapping.PermissionsMapping.DomainsList;
							string mappedDomainUser = string.Empty;
							// The domain step splits adminValue into a domain and a user name.
							// Each entry's Source is a comma-separated domain list compared
							// trimmed and case-insensitively, so a Source of "A, B" matches domain
							// "b". The break only leaves the inner loop, so a later matching entry
							// overwrites the result and the last match wins.
							FindDomainFromUserName domainFinder = new FindDomainFromUserName();
							string domainName = domainFinder.GetDomain(adminValue);
							string userName = domainFinder.GetUserName(adminValue);

							foreach (MappingDomains mappingDomain_Element in domainsList)
							{
								foreach (string mappingStringValue in mappingDomain_Element.Source.Split(new char[] { ',' }))
								{
									if (string.Equals(mappingStringValue.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
									{
										// If Destination contains the map character, the user name
										// goes first (user + char + Destination); otherwise
										// Destination comes first, joined to the user name with
										// the domain-user character.
										if (mappingDomain_Element.Destination.Contains(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR))
										{
											mappedDomainUser = userName + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR + mappingDomain_Element.Destination;
											break;
										}
										mappedDomainUser = mappingDomain_Element.Destination + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSER_CHAR + userName;
										break;
									}
								}
							}

							if (!string.IsNullOrEmpty(mappedDomainUser))
							{
								folderCreatedByID = sharePointHelper.GetUserService().GetUserID(mappedDomainUser, UserIDQueryType.LoginName, ref folderCreatedByLogin);
								intUserID = Convert.ToInt32(folderCreatedByID);
							}

							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg8, adminValue, ProcessMessage.ProcessStepMsg11);
							}
						}
					}

					// An applied alternate keeps its message as a note and leaves
					// hasCreatedByError false. Any other message is wrapped by
					// CollectPostOperationErrors under the step label and sets the flag.
					if (!string.IsNullOrEmpty(errorMessage1))
					{
						if (isAlternateApplied)
						{
							createdByErrorMessage = errorMessage1;
						}
						else
						{
							createdByErrorMessage = CollectPostOperationErrors(ProcessMessage.ProcessStepMsg1, errorMessage1);
							hasCreatedByError = true;
						}
					}

					// The write happens only when the host reports that an update is required. The
					// condition reduces to intUserID >= 0, so the None option (ID 0) still writes
					// createdByValue, while a failed lookup (ID below 0) does not.
					if (e.GetHost().IsUpdateRequired())
					{
						UpdateProperties createdByProperty = sharePointHelper.GetColumnProperties().GetProperty(ProcessMessage.ProcessStepMsg29);
						if ((string.IsNullOrEmpty(errorMessage1) && intUserID >= 0) || intUserID >= 0)
						{
							e.GetUpdateItem().SetValue(createdByProperty, createdByValue);
						}
					}
				}
				else
				{
					// Validation failure: the flag is set and the validator's message is wrapped
					// the same way as a resolution error.
					hasCreatedByError = true;
					createdByErrorMessage = CollectPostOperationErrors(ProcessMessage.ProcessStepMsg1, errorMessage1);
				}
			}
			// Mirrors the Created By block with its own fields and messages. It also handles the
			// CurrentUser and ProcessUser options, and it writes the property before classifying
			// the error rather than after.
			if (settings.Metadata.ImportFolderModifiedBy)
			{
				string errorMessage1 = string.Empty;
				int intUserID = 0;
				string dataValue = string.Empty;
				isAlternateApplied = false;
				string adminValue = string.Empty;
				hasModifiedByError = false;
				modifiedByErrorMessage = string.Empty;

				// Same validator as above, but the second argument is false here instead of true.
				errorMessage1 = ValidateSystemUserColumn(false, false);

				if (string.IsNullOrEmpty(errorMessage1))
				{
					switch (settings.Metadata.FolderModifiedByOptions)
					{
						case SystemUserUpdateOptions.None:
							folderModifiedBy = "";
							break;
						case SystemUserUpdateOptions.Fixed:
							folderModifiedBy = settings.Metadata.FolderModifiedBy;
							folderModifiedByID = sharePointHelper.GetUserService().GetUserID(folderModifiedBy, UserIDQueryType.LoginName, ref folderModifiedByLogin);
							intUserID = Convert.ToInt32(folderModifiedByID);
							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg12, StringFormat.Quotes(folderModifiedBy));
							}
							break;
						case SystemUserUpdateOptions.LookupFile:
							if (lookupRow != null)
							{
								if (lookupTable.Columns.Contains(settings.Metadata.FolderModifiedBy))
								{
									folderModifiedBy = lookupRow[settings.Metadata.FolderModifiedBy].ToString();
								}
								else
								{
									errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST1, settings.Metadata.FolderModifiedBy, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST2);
								}
								folderModifiedByID = sharePointHelper.GetUserService().GetUserID(folderModifiedBy, UserIDQueryType.LoginName, ref folderModifiedByLogin);
								intUserID = Convert.ToInt32(folderModifiedByID);
								if (intUserID <= 0)
								{
									errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg12, StringFormat.Quotes(folderModifiedBy));
								}
							}
							break;
						// Both options take the ID from the event arguments rather than from the
						// user service, so no login is filled.
						case SystemUserUpdateOptions.CurrentUser:
						case SystemUserUpdateOptions.ProcessUser:
							folderModifiedByID = e.GetCurrentUserID().ToString();
							intUserID = Convert.ToInt32(folderModifiedByID);
							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg12, StringFormat.Quotes(folderModifiedBy));
							}
							break;
						default:
							errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg4, settings.Metadata.FolderModifiedByOptions.ToString(), ProcessMessage.ProcessStepMsg13);
							break;
					}

					adminValue = folderModifiedBy;

					// Same fallback gate and order as the Created By block: alternate, then user
					// mapping, then domain mapping.
					if (!string.IsNullOrEmpty(errorMessage1) && templateSettings != null && processName == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_TABLE_NAME)
					{
						if (!string.Equals(templateSettings.MetadataSettings.AlternateFolderModifiedBy, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_LOOKUP_ALLOW_ALL, StringComparison.InvariantCultureIgnoreCase))
						{
							folderModifiedByID = sharePointHelper.GetUserService().GetUserID(templateSettings.MetadataSettings.AlternateFolderModifiedBy, UserIDQueryType.LoginName, ref folderModifiedByLogin);
							intUserID = Convert.ToInt32(folderModifiedByID);
							if (intUserID <= 0)
							{
								dataValue = string.Concat(ProcessMessage.ProcessStepMsg14, StringFormat.Quotes(templateSettings.MetadataSettings.AlternateFolderModifiedBy));
							}

							if (string.IsNullOrEmpty(dataValue))
							{
								isAlternateApplied = true;
								errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG001, templateSettings.MetadataSettings.AlternateFolderModifiedBy, ProcessMessage.ProcessStepMsg15);
							}
							else
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg16, templateSettings.MetadataSettings.FolderModifiedBy, ProcessMessage.ProcessStepMsg9, templateSettings.MetadataSettings.AlternateFolderModifiedBy, ProcessMessage.ProcessStepMsg17);
							}
						}
						else
						{
							isAlternateApplied = true;
							errorMessage1 = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG001, defaultUserName, ProcessMessage.ProcessStepMsg15);
						}

						if (!string.IsNullOrEmpty(errorMessage1) && !isAlternateApplied)
						{
							permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.UserTemplateName, true, false);
							List<MappingUsers> usersList = permissionsMapping.PermissionsMapping.UsersList;
							string mappedUser = string.Empty;
							foreach (MappingUsers mappingUser_Element in usersList)
							{
								if (string.Equals(mappingUser_Element.Source, adminValue, StringComparison.InvariantCultureIgnoreCase))
								{
									mappedUser = mappingUser_Element.Destination;
									break;
								}
							}

							// Unlike the Created By block, the lookup runs even when no mapping
							// entry matched, passing an empty mappedUser to GetUserID.
							folderModifiedByID = sharePointHelper.GetUserService().GetUserID(mappedUser, UserIDQueryType.LoginName, ref folderModifiedByLogin);
							intUserID = Convert.ToInt32(folderModifiedByID);
							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg16, adminValue, ProcessMessage.ProcessStepMsg11);
							}
						}

						if (!string.IsNullOrEmpty(errorMessage1) && !isAlternateApplied)
						{
							permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.DomainTemplateName, false, true);
							List<MappingDomains> domainsList = permissionsMapping.PermissionsMapping.DomainsList;
							string mappedDomainUser = string.Empty;
							FindDomainFromUserName domainFinder = new FindDomainFromUserName();
							string domainName = domainFinder.GetDomain(adminValue);
							string userName = domainFinder.GetUserName(adminValue);

							foreach (MappingDomains mappingDomain_Element in domainsList)
							{
								foreach (string mappingStringValue in mappingDomain_Element.Source.Split(new char[] { ',' }))
								{
									if (string.Equals(mappingStringValue.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
									{
										if (mappingDomain_Element.Destination.Contains(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR))
										{
											mappedDomainUser = userName + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR + mappingDomain_Element.Destination;
											break;
										}
										mappedDomainUser = mappingDomain_Element.Destination + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSER_CHAR + userName;
										break;
									}
								}
							}

							// As with the user step, the lookup runs even if no domain entry
							// matched and mappedDomainUser is still empty.
							folderModifiedByID = sharePointHelper.GetUserService().GetUserID(mappedDomainUser, UserIDQueryType.LoginName, ref folderModifiedByLogin);
							intUserID = Convert.ToInt32(folderModifiedByID);
							if (intUserID <= 0)
							{
								errorMessage1 = string.Concat(ProcessMessage.ProcessStepMsg16, adminValue, ProcessMessage.ProcessStepMsg11);
							}
						}
					}

					// Uses the same condition as the Created By block, which reduces to intUserID
					// >= 0, and writes the modifiedByValue field.
					if (e.GetHost().IsUpdateRequired())
					{
						UpdateProperties modifiedByProperty = sharePointHelper.GetColumnProperties().GetProperty(ProcessMessage.ProcessStepMsg30);
						if ((string.IsNullOrEmpty(errorMessage1) && intUserID >= 0) || intUserID >= 0)
						{
							e.GetUpdateItem().SetValue(modifiedByProperty, modifiedByValue);
						}
					}

					// Same classification as above: an applied alternate is kept as a note, and
					// anything else is wrapped and flagged.
					if (!string.IsNullOrEmpty(errorMessage1))
					{
						if (isAlternateApplied)
						{
							modifiedByErrorMessage = errorMessage1;
						}
						else
						{
							modifiedByErrorMessage = CollectPostOperationErrors(ProcessMessage.ProcessStepMsg2, errorMessage1);
							hasModifiedByError = true;
						}
					}
				}
				else
				{
					hasModifiedByError = true;
					modifiedByErrorMessage = CollectPostOperationErrors(ProcessMessage.ProcessStepMsg2, errorMessage1);
				}
			}
		}

		/// <summary>
		/// Resolves the folder content type. Each option calls Load_ContentType and then
		/// Get_Content_Type, whose returned text is empty on success. An exception is logged and
		/// swallowed, so hasContentTypeError keeps whatever value it had when the exception
		/// occurred.
		/// </summary>
		private void Update_Folder_ContentType(UpdateActionEventArgs e)
		{
			string functionValue = "";
			isAlternateApplied = false;
			hasContentTypeError = false;
			contentTypeErrorMessage = "";
			try
			{
				switch (settings.Metadata.FolderContentTypeOption)
				{
					case ContentTypeOptions.None:
						// The None option clears the folder content type without any error.
						folderContentType = null;
						break;
					case ContentTypeOptions.Fixed:
						Load_ContentType(settings.Metadata.FolderContentType, ContentTypeSource.Specific);
						contentTypeErrorMessage = Get_Content_Type(e, settings.Metadata.FolderContentType);
						break;
					case ContentTypeOptions.Function :
						// ProcessFunctions evaluates the configured expression against lookupRow
						// and writes its message into the functionMessage field, which is used
						// below if the lookup fails.
						functionValue = ProcessFunctions(settings.Metadata.FolderContentType, lookupRow, out functionMessage);
						Load_ContentType(functionValue, ContentTypeSource.Function);
						contentTypeErrorMessage = Get_Content_Type(e, functionValue);
						// For the Function option a failure message is reformatted together with
						// functionMessage before it goes into the fallback path below.
						if (!string.IsNullOrEmpty(contentTypeErrorMessage))
							contentTypeErrorMessage = string.Format(ProcessMessage.ProcessStepMsg18, contentTypeErrorMessage, functionMessage);
						break;
					case ContentTypeOptions.LookupFile:
						// A null lookupRow clears the content type silently, whereas a missing
						// column produces an error and skips loading.
						if (lookupRow != null)
						{
							if (lookupTable.Columns.Contains(settings.Metadata.FolderContentType))
							{
								contentTypeValue = lookupRow[settings.Metadata.FolderContentType].ToString();
								Load_ContentType(contentTypeValue, ContentTypeSource.LookupFile);
								contentTypeErrorMessage = Get_Content_Type(e, contentTypeValue);
							}
							else
							{
								contentTypeErrorMessage = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST1, settings.Metadata.FolderContentType, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_COLUMN_NOTEXIST2);
							}
						}
						else
						{
							folderContentType = null;
						}
						break;
					default:
						contentTypeErrorMessage = string.Concat(ProcessMessage.ProcessStepMsg19, settings.Metadata.FolderContentTypeOption.ToString(), ProcessMessage.ProcessStepMsg20);
						break;

				}

				// Fallback applies only for the lookup-table process with template settings
				// loaded. If the alternate loads, its note is kept as an applied alternate. If it
				// fails, Get_Content_Type's error replaces the message and isAlternateApplied
				// stays false, so the failure is flagged below.
				if (!string.IsNullOrEmpty(contentTypeErrorMessage) && templateSettings != null && processName == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_TABLE_NAME)
				{
					if(!string.Equals(templateSettings.MetadataSettings.AlternateFolderContentType, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_LOOKUP_ALLOW_ALL, StringComparison.InvariantCultureIgnoreCase))
					{
						string contenttype = templateSettings.MetadataSettings.AlternateFolderContentType;
						Load_ContentType(contenttype, ContentTypeSource.Specific);
						contentTypeErrorMessage = Get_Content_Type(e, contenttype);
						if (string.IsNullOrEmpty(contentTypeErrorMessage))
						{
							isAlternateApplied = true;
							contentTypeErrorMessage = string.Concat(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG001, templateSettings.MetadataSettings.AlternateFolderContentType, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG002);
						}
					}
					else
					{
						// The allow-all marker skips loading any alternate and records a fixed
						// note as an applied alternate.
						isAlternateApplied = true;
						contentTypeErrorMessage = Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_CONTENTTYPE_FOLDER_MSG003;
					}
				}

				// Only non-alternate messages are wrapped under the step label and set
				// hasContentTypeError.
				if (!string.IsNullOrEmpty(contentTypeErrorMessage) && !isAlternateApplied)
				{
					contentTypeErrorMessage = CollectPostOperationErrors(ProcessMessage.ProcessStepMsg21, contentTypeErrorMessage);
					hasContentTypeError = true;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKIT_Updating_Error, ProcessMessage.ProcessStepMsg22, ex.Message);
			}

		}

		/// <summary>
		/// Returns true when the given column is the reference column and the item action requires it to be skipped.
		/// </summary>
		private bool ProcessReferenceColumn(UpdateActionEventArgs e,UpdateProperties updatePro)
		{

			try
			{
				// The name comparison is case-insensitive and culture-invariant. A null property
				// or any other column falls through and returns false, meaning the column is not
				// skipped.
				if ((object)updatePro != null && string.Compare(settings.Metadata.ReferenceColumn, updatePro.GetColumnName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					// CreateNew never skips. Update and UpdateOrCreate defer to the event
					// arguments' check on the item, and UpdateAll or any unknown option always
					// skips.
					switch (batchActionOption)
					{
						case ItemActionOptions.CreateNew:
							return false;
						case ItemActionOptions.Update:
						case ItemActionOptions.UpdateOrCreate:
							return e.ChekItemForUpdateOperation();
						case ItemActionOptions.UpdateAll:
						default:
							return true;
					}
				}
			}
			catch (Exception ex)
			{
				// An exception is logged and the method returns false, so the column is processed
				// normally.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKIT_Updating_Error, ProcessMessage.ProcessStepMsg23, ex.Message);
			}
			return false;
		}
		#endregion

		#region [ GetFileColumnValues ]

		/// <summary>
		/// Converts the mapped column values of the source row, resolving user columns through the user and domain mapping templates.
		/// </summary>
		private string GetFileColumnValues(UpdateActionEventArgs e, DataRow sourceRow, out bool mappedSuccessfully)
		{
			// The date kind is set to Unspecified for the conversions, and the finally block sets
			// it to Utc on every exit, including exceptions.
			System.Text.StringBuilder columnValues = new System.Text.StringBuilder();
			mappedSuccessfully = false;
			List<UpdateProperties> processedProperties = new List<UpdateProperties>();
			// Declared outside the loop, so it can still hold the mapping found for an earlier
			// column; the Destination check further down guards against using it for the wrong
			// column.
			Pelvera.DocKIT.Controls.MappingColumns mappingColumn = null;
			try
			{
				sharePointHelper.SetDateTimeKind(DateTimeKind.Unspecified);

				foreach (DataColumn dataColumn in dataHelper.MappedColumns)
				{
					try
					{
						// The loop needs a property for each mapped column; a missing property is
						// skipped by the null test below.
						UpdateProperties updatepropertiesCollection = dataHelper.ColumnProperties[dataColumn];

						// A column is skipped if its property is null, its name matches message
						// 25, or its type matches any of messages 26 to 35. It is also skipped if
						// the property was already handled, if it is the reference column to skip,
						// or, in the lookup-table process, if it is not an imported column.
						// Because && binds tighter than ||, the last test applies only to that
						// process.
						if ((object)updatepropertiesCollection == null
							|| string.Compare(ProcessMessage.ProcessStepMsg25, updatepropertiesCollection.GetColumnName(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg26, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg27, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg28, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg29, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg30, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg31, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg32, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg33, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg34, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| string.Compare(ProcessMessage.ProcessStepMsg35, updatepropertiesCollection.GetColumnType(), true, System.Globalization.CultureInfo.InvariantCulture) == 0
							|| processedProperties.Contains(updatepropertiesCollection) || ProcessReferenceColumn(e, updatepropertiesCollection) || processName == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_TABLE_NAME && !importedColumns.Contains(dataColumn))
						{
							continue;
						}

						// The property is recorded before conversion, so a second column mapped to
						// the same property is skipped even if this one fails.
						processedProperties.Add(updatepropertiesCollection);

						string columnValue = string.Empty;
						if (processName == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_TABLE_NAME)
						{
							// With automatic mapping and a same-named lookup column, the value is
							// read by the property's column name with dots replaced by '#', so
							// "a.b" reads column "a#b".
							if (lookupTable.Columns.Contains(dataColumn.ColumnName) && settings.Lookup.MappingOption == MappingOptions.Automatic)
								columnValue = sourceRow[updatepropertiesCollection.GetColumnName().Replace('.', '#')].ToString();
							else
							{
								// Otherwise the first template mapping of the specific type whose
								// Destination matches this column is used; a Source column missing
								// from the lookup table gives an empty value.
								foreach (Pelvera.DocKIT.Controls.MappingColumns mappingColumns_object_Element in templateSettings.ColumnMapping.Columns)
								{
									if (string.Equals(mappingColumns_object_Element.type, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_LOOKUP_TYPE_SPECIFIC, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mappingColumns_object_Element.Destination, dataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
									{
										mappingColumn = mappingColumns_object_Element;

										if (lookupTable.Columns.Contains(mappingColumns_object_Element.Source))
										{
											columnValue = sourceRow[mappingColumns_object_Element.Source].ToString().Trim();
										}
										else
										{
											columnValue = "";
										}
										break;
									}
								}

								// An empty result falls back to the lookup column with the same
								// name as the mapped column.
								if (string.IsNullOrEmpty(columnValue) && lookupTable.Columns.Contains(dataColumn.ColumnName))
								{
									columnValue = sourceRow[dataColumn.ColumnName.Trim()].ToString();
								}
							}
						}
						else
						{
							// Outside the lookup-table process, the value always comes from the
							// property's column name with dots replaced by '#'.
							columnValue = sourceRow[updatepropertiesCollection.GetColumnName().Replace('.', '#')].ToString();
						}

						string erroMessage = string.Empty;
						string convertedValue = string.Empty;

						// ConvertImportedValue returns an error message and puts the converted
						// text in its out argument; an empty message means the conversion
						// succeeded.
						erroMessage = ConvertImportedValue(e, updatepropertiesCollection, columnValue, out convertedValue);

						// A failed conversion is retried with the mapping's default value only
						// when the mapping belongs to this column. An allow-all default skips the
						// column entirely, adding no output. A mapping that belongs to another
						// column causes a retry with the unchanged value.
						if (!string.IsNullOrEmpty(erroMessage) && mappingColumn != null)
						{
							if (string.Equals(mappingColumn.Destination, dataColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase))
							{
								if (string.Equals(mappingColumn.DefaultValue, Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_LOOKUP_ALLOW_ALL, StringComparison.InvariantCultureIgnoreCase))
								{
									continue;
								}
								columnValue = mappingColumn.DefaultValue.Trim();
							}
							erroMessage = ConvertImportedValue(e, updatepropertiesCollection, columnValue, out convertedValue);
						}

						if (!string.IsNullOrEmpty(erroMessage))
						{
							// Only the two user field types (messages 42 and 43) get the mapping
							// retry; each ';'-separated name is resolved on its own.
							if (updatepropertiesCollection.GetFieldType() == ProcessMessage.ProcessStepMsg42 || updatepropertiesCollection.GetFieldType() == ProcessMessage.ProcessStepMsg43)
							{
								if (!string.IsNullOrEmpty(columnValue))
								{
									string[] splitedValue = columnValue.Split(new char[] { ';' });
									string mappedUser = string.Empty;
									string loginName = string.Empty;
									System.Text.StringBuilder updatedValue = new System.Text.StringBuilder();
									string lookupResult = Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_AD_NOTFOUND;

									foreach (string splitValue in splitedValue)
									{
										// The user template is reloaded for each name. mappedUser
										// is reset to the raw name on every entry and replaced by
										// Destination on the first match. If the list is empty, no
										// lookup runs and lookupResult keeps its earlier value,
										// which before the first name is the not-found resource.
										permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.UserTemplateName, true, false);

										if (permissionsMapping != null && permissionsMapping.PermissionsMapping.UsersList.Count > 0)
										{
											List<MappingUsers> usersList = permissionsMapping.PermissionsMapping.UsersList;

											foreach (Pelvera.DocKIT.Controls.MappingUsers mappingUser_Element in usersList)
											{
												mappedUser = splitValue;
												if (string.Equals(mappingUser_Element.Source.Trim(), splitValue.Trim(), StringComparison.InvariantCultureIgnoreCase))
												{
													mappedUser = mappingUser_Element.Destination;
													break;
												}
											}

											lookupResult = sharePointHelper.GetUserService().GetUserID(mappedUser, UserIDQueryType.LoginName, ref loginName);
										}

										// A not-found result, or one equal to message 47, sends
										// the name through the domain template; mappedUser
										// restarts from the raw name, and the last matching domain
										// entry wins.
										if (lookupResult == Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_MSG_AD_NOTFOUND || lookupResult == ProcessMessage.ProcessStepMsg47)
										{
											permissionsMapping = PermissionsMappingSettings.GetSettings(settings.Lookup.DomainTemplateName, false, true);
											if (permissionsMapping != null && !string.IsNullOrEmpty(columnValue))
											{
												List<MappingDomains> domainsList = permissionsMapping.PermissionsMapping.DomainsList;

												FindDomainFromUserName domainFinder = new FindDomainFromUserName();
												string domainName = domainFinder.GetDomain(splitValue);
												string userName = domainFinder.GetUserName(splitValue);
												mappedUser = splitValue;

												foreach (MappingDomains mappingDomain_Element in domainsList)
												{
													foreach (string mappingStringValue in mappingDomain_Element.Source.Split(new char[] { ',' }))
													{
														if (string.Equals(mappingStringValue.Trim(), domainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
														{
															if (mappingDomain_Element.Destination.Contains(Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR))
															{
																mappedUser = userName + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSERMAP_CHAR + mappingDomain_Element.Destination;
																break;
															}
															mappedUser = mappingDomain_Element.Destination + Pelvera.DocKIT.Product.Resources.ProductMessages.SPDOCKITCUBE_UPDATING_DOMAINUSER_CHAR + userName;
															break;
														}
													}
												}
											}
										}

										// Each resolved name is appended with the message 44
										// separator. Trailing ';' characters are trimmed before
										// the joined list is converted again.
										updatedValue.Append(mappedUser + ProcessMessage.ProcessStepMsg44);
									}

									erroMessage = ConvertImportedValue(e, updatepropertiesCollection, updatedValue.ToString().TrimEnd(new char[] { ';' }), out convertedValue);
								}
							}
						}

						// NormalizeFileContent receives the raw value, the converted value and any
						// remaining error. It appends to columnValues and may set
						// mappedSuccessfully through its ref argument.
						NormalizeFileContent(updatepropertiesCollection, columnValue, convertedValue, erroMessage, columnValues, ref mappedSuccessfully);
					}
					catch (Exception ex)
					{
						// A failure on one column is logged and the loop moves on, so the other
						// columns are still processed.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ProcessMessage.ProcessStepMsg54, ProcessMessage.ProcessStepMsg51, ex.Message);
					}
				}

				// An empty builder and the outer catch both return an empty string, so callers
				// cannot tell "no columns" from a failure by the return value alone.
				if (columnValues.Length != 0)
				{
					return columnValues.ToString();
				}
				return string.Empty;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ProcessMessage.ProcessStepMsg54, ProcessMessage.ProcessStepMsg51, ex.Message);
			}
			finally
			{
				sharePointHelper.SetDateTimeKind(DateTimeKind.Utc);
			}
			return string.Empty;
		}
#endregion 

		#endregion
	}
}
