/*
 * Checks and converts the mapped column values of a destination list item, reports required fields
 * left empty, and builds the approval, date and user update details for a document. PreProcessData
 * and Y3zlt walk the cached columns, skip excluded fields, pass each value through mm, and hand
 * the outcome to CheckRequiredValue. CheckRequiredValue writes into the caller's StringBuilder and
 * sets the shared missing-required flag. It reads gu, so the content-type rule applies only after
 * ApplyContentType has set gu. mv sets iu from an approval status text, and mx and my copy iu, iv,
 * the date fields and hy/hz into an SPMetadataUpdateDetails. Only my sends the details, through
 * _x64updater.LoCwbZ; every method here logs exceptions to ErrorLog instead of throwing them.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Text;
using AccountNameParser = __nd696e69bc17857f94b8e2375.NTFSAttributeReader;
using ContentTypeDefinition = RemoteSiteModel.ContentTypeInfo;
using ContentTypeSource = Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource;
using DocKITListManagement12 = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using DocumentItemData = RemoteSiteModel.ExportItem;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using FieldDefinition = RemoteSiteModel.RemoteListField;
using ItemDataBase = RemoteConnection.__n9d3725be7786878e408922eb;
using ItemReference = RemoteSiteModel.SiteList;
using ListItemData = RemoteSiteModel.LibraryFolder;
using SPContentApprovalStatusType = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType;
using SPMetadataUpdateDetails = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPMetadataUpdateDetails;
using SPMetadataUpdateType = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPMetadataUpdateType;
using SPSystemDateUpdateType = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPSystemDateUpdateType;
using SPSystemUserUpdateType = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPSystemUserUpdateType;

namespace ListUpdaterEngine
{
	public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
	{
		/// <summary>
		/// Returns the collected messages, or an empty string when none were written, and sets
		/// hasMissingRequired through CheckRequiredValue. An exception outside the per-column try
		/// is logged and also yields an empty string, so the return value alone does not show
		/// whether the walk finished.
		/// </summary>
		private string PreProcessData(ListItemData item, DataRow row, out bool hasMissingRequired)
		{
			StringBuilder messages = new StringBuilder();
			hasMissingRequired = false;
			// Holds the fields already handled, so a field mapped from several columns is checked
			// only for the first of them.
			List<FieldDefinition> processedFields = new List<FieldDefinition>();
			FieldDefinition field;
			try
			{
				// Conversions run with the list's date kind set to Unspecified. The finally block
				// sets it back to Utc even when the loop throws.
				_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
				foreach (DataColumn column in _listCache.bbk)
				{
					// A failing column is logged and the loop moves on to the next column.
					try
					{
						field = null;
						field = _listCache.FieldsByColumn[column];
						// A column is skipped when it has no field, or when the field's display
						// name or internal name equals one of the fixed b.y names. It is also
						// skipped when the field was already processed, when mn returns true, or
						// when _taskType equals b.y.aec() and gp does not list the column.
						if (field == null || string.Compare(b.y.aae(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.и(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.acb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Р(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.У(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Ц(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Г(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.к(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.adv(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.adw(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.в(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| processedFields.Contains(field) || mn(item, field) || (_taskType == b.y.aec()
								&& !gp.Contains(column.ColumnName)))
						{
							continue;
						}

						processedFields.Add(field);
						string sourceValue = string.Empty, source = string.Empty;

						// This loop has no break, so when several mappings share this destination
						// the last one wins. The value carried on is that mapping's trimmed Source
						// text.
						foreach (MappingColumns mapping in hd.ColumnMapping.Columns)
						{
							if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
							{
								source = mapping.Source.Trim();
								sourceValue = source;
							}
						}

						string convertedValue = string.Empty, errorMessage = string.Empty;

						// The text mm returns is passed on as the error message, together with
						// convertedValue.
						errorMessage = mm(item, field, sourceValue, out convertedValue);

						// CheckRequiredValue appends the error message and any missing-value
						// message to messages itself.
						CheckRequiredValue(field, sourceValue, convertedValue, errorMessage, messages, ref hasMissingRequired);
					}
					catch (Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.aeb(), ex.Message);
					}
				}

				if (messages.Length == 0)
				{
					return string.Empty;
				}
				else
				{
					return messages.ToString();
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.aeb(), ex.Message);
			}
			finally
			{
				_destinationList.SetDateTimeKind(DateTimeKind.Utc);
			}

			return string.Empty;
		}

		/// <summary>
		/// Same column walk as PreProcessData, but the value comes from row through li. When mm
		/// reports an error, the method retries with the mapping's DefaultValue, then with a user
		/// mapping from he, then with a domain-mapped account. The last attempt's result goes to
		/// CheckRequiredValue.
		/// </summary>
		private string Y3zlt(ListItemData item, DataRow row, out bool hasMissingRequired)
		{
			StringBuilder messages = new StringBuilder();
			hasMissingRequired = false;

			List<FieldDefinition> processedFields = new List<FieldDefinition>();
			// Declared outside the column loop, so it still holds the mapping matched for an
			// earlier column. The Destination check before the default-value retry keeps that
			// older mapping from supplying its DefaultValue.
			MappingColumns mapping = null;
			FieldDefinition field;

			try
			{
				_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);

				foreach (DataColumn column in _listCache.bbk)
				{
					try
					{
						field = null;
						field = _listCache.FieldsByColumn[column];

						// Same skip rules as PreProcessData, except that a column must always be listed in
						// HCi25 to be processed here.
						if (field == null || string.Compare(b.y.aae(), field.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.и(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.acb(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Р(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.У(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Ц(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.Г(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.к(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.adv(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.adw(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| string.Compare(b.y.в(), field.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
							|| processedFields.Contains(field) || mn(item, field)
							|| (!HCi25.Contains(column.ColumnName)))
						{
							continue;
						}

						processedFields.Add(field);
						string sourceValue = string.Empty;

						// Unlike PreProcessData, this loop stops at the first mapping whose
						// Destination matches.
						foreach (MappingColumns candidate in hd.ColumnMapping.Columns)
						{
							if (string.Equals(candidate.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
							{
								mapping = candidate;

								row[candidate.Source.ToString()].ToString().Trim();

								// li reads the cell for this column and sets _FunctionerrorMessage when reading
								// fails; that error is added to the messages, and the value it
								// returned is still converted.
								sourceValue = li(column.ColumnName, row, out _FunctionerrorMessage);

								// Both branches break, so only the first matching mapping is read;
								// the else branch adds the read error to messages before breaking.
								if (string.IsNullOrEmpty(_FunctionerrorMessage))
								{
									break;
								}
								else
								{
									messages.Append(b.y.adx() + candidate.Destination + b.y.ady() + _FunctionerrorMessage);
								}

								break;
							}
						}

						string convertedValue = string.Empty, errorMessage = string.Empty;

						errorMessage = mm(item, field, sourceValue, out convertedValue);

						// First retry. When DefaultValue equals b.y.adz(), compared
						// case-insensitively, the column is dropped with no required check and no
						// message. Otherwise the trimmed default replaces sourceValue, which the
						// later retries then use.
						if (!string.IsNullOrEmpty(errorMessage) && mapping != null)
						{
							if (string.Equals(mapping.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
							{
								if (string.Equals(mapping.DefaultValue, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
								{
									continue;
								}

								sourceValue = mapping.DefaultValue.Trim();
							}

							errorMessage = mm(item, field, sourceValue, out convertedValue);
						}

						if (!string.IsNullOrEmpty(errorMessage))
						{
							// Second retry: the first user mapping whose Source equals
							// sourceValue, ignoring case, gives the Destination to convert.
							if (he != null && he.PermissionsMapping.UsersList.Count > 0)
							{
								List<MappingUsers> usersList = he.PermissionsMapping.UsersList;

								string mappedUser = string.Empty;

								foreach (MappingUsers userMapping in usersList)
								{
									if (string.Equals(userMapping.Source, sourceValue, StringComparison.InvariantCultureIgnoreCase))
									{
										mappedUser = userMapping.Destination;
										break;
									}
								}

								// When no user mapping matches, mappedUser stays empty and no
								// conversion is tried, so the domain step still runs.
								if (!string.IsNullOrEmpty(mappedUser))
								{
									errorMessage = mm(item, field, mappedUser, out convertedValue);
								}
							}
						}

						// Third retry. he is reassigned here, so the user-mapping step for the
						// columns that follow uses whatever this call returned.
						if (!string.IsNullOrEmpty(errorMessage))
						{
							he = PermissionsMappingSettings.__n7c6805c69d6f2747d1d935f8(_taskSettings.Lookup.DomainTemplateName, false, true);

							if (he != null && he.PermissionsMapping.DomainsList.Count > 0)
							{
								List<MappingDomains> domainsList = he.PermissionsMapping.DomainsList;

								string mappedAccount = string.Empty;

								AccountNameParser accountParser = new AccountNameParser();

								// The domain part comes from GetDomainName and the user part from
								// umsqI, both taken from the current sourceValue.
								string domainName = accountParser.GetDomainName(sourceValue), userName = accountParser.umsqI(sourceValue);

								foreach (MappingDomains domainMapping in domainsList)
								{
									if (string.Equals(domainMapping.Source, domainName, StringComparison.InvariantCultureIgnoreCase))
									{
										// If the matched Destination contains the b.y.Ќ() text,
										// the account is user, b.y.aea(), destination. Otherwise
										// it is destination, b.y.µ(), user. Only the first
										// matching domain is used.
										if (domainMapping.Destination.Contains(b.y.Ќ()))
										{
											mappedAccount = userName + b.y.aea() + domainMapping.Destination;
										}
										else
										{
											mappedAccount = domainMapping.Destination + b.y.µ() + userName;
										}

										break;
									}
								}

								// mm runs even when no domain matched; mappedAccount is then empty
								// and the error comes from converting an empty string.
								errorMessage = mm(item, field, mappedAccount, out convertedValue);
							}
						}

						// sourceValue here is the cell value or its default, even when
						// convertedValue came from a user or account mapping.
						CheckRequiredValue(field, sourceValue, convertedValue, errorMessage, messages, ref hasMissingRequired);
					}
					catch (Exception ex)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.aeb(), ex.Message);
					}
				}

				if (messages.Length == 0)
				{
					return string.Empty;
				}
				else
				{
					return messages.ToString();
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.aeb(), ex.Message);
			}
			finally
			{
				_destinationList.SetDateTimeKind(DateTimeKind.Utc);
			}

			return string.Empty;
		}

		/// <summary>
		/// Stores the destination content type whose __ne4a280d20f0fb19bff4121a7 equals the trimmed
		/// name, ignoring case, in gu. When its Id starts with b.y.adr(), the name and Id are
		/// staged on item through the bbi and BtwH3Z fields. Otherwise the b.y.ads() message is
		/// returned. A null name returns an empty string with gu null.
		/// </summary>
		private string ApplyContentType(ListItemData item, string contentTypeName)
		{
			string message = "";
			string fieldValue = "", fieldText = "";

			try
			{
				// gu is cleared first, so an unknown or null content type leaves it null; CheckRequiredValue
				// then treats every field as part of the content type.
				gu = null;

				if (contentTypeName != null)
				{
					foreach (ContentTypeDefinition contentType in _destinationList.GetContentTypes())
					{
						// Both branches break, so only the first content type with a matching name
						// is considered.
						if (string.Compare(contentType.__ne4a280d20f0fb19bff4121a7, contentTypeName.Trim(), true, CultureInfo.InvariantCulture) == 0)
						{
							gu = contentType;
							if (gu.Id.StartsWith(b.y.adr(), StringComparison.InvariantCultureIgnoreCase))
							{
								// fieldValue is reused by both GetCompiledValue calls, so each
								// StageMetadataValue has to run before the next call overwrites
								// it.
								_listCache.bbi.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref fieldValue, ref fieldText, false);

								item.StageMetadataValue(_listCache.bbi.GetInternalName(), fieldValue);

								_listCache.BtwH3Z.GetCompiledValue(contentType.Id, ref fieldValue, ref fieldText, false);

								item.StageMetadataValue(_listCache.BtwH3Z.GetInternalName(), fieldValue);
								break;
							}
							else
							{
								message = string.Format(b.y.ads(), contentTypeName);
								break;
							}
						}
					}

					// When a name matched but its Id was rejected, gu is already set, so this
					// message is only for a name with no match at all.
					if (gu == null)
					{
						message = string.Format(b.y.adt(), contentTypeName);
					}
				}

				return message;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.adu(), ex.Message);
			}

			return "";
		}

		/// <summary>
		/// Both values are reset first. A null reference leaves both empty; if the second call
		/// throws, only listTemplateId is filled.
		/// </summary>
		private void GatherDestinationListInformation(ItemReference reference)
		{
			listTemplateId = string.Empty;
			listBaseType = string.Empty;

			try
			{
				if (reference != null)
				{
					listTemplateId = reference.GetListTemplateId().ToString();
					listBaseType = reference.__n44743630dc4ac83e8f128480().ToString();
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ado(), b.y.adq(), ex.Message);
			}
		}

		/// <summary>
		/// Dispatches on the exact runtime type of itemData, so a subclass of either type, or any
		/// other type, leaves convertedValue null. The text mm returns is not used here, and a null
		/// itemData is logged through the catch.
		/// </summary>
		private void PfXV6Z(ItemDataBase itemData, FieldDefinition field, string sourceValue, out string convertedValue)
		{
			convertedValue = null;

			try
			{
				if (typeof(ListItemData).Equals(((object)itemData).GetType()))
				{
					ListItemData listItem = null;
					listItem = (ListItemData)((object)itemData);
					mm(listItem, field, sourceValue, out convertedValue);
					listItem = null;
				}
				else if (typeof(DocumentItemData).Equals(((object)itemData).GetType()))
				{
					DocumentItemData documentItem = null;
					documentItem = (DocumentItemData)((object)itemData);
					mm(documentItem, field, sourceValue, out convertedValue);
					documentItem = null;
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ado(), b.y.adp(), ex.Message);
			}
		}

		/// <summary>
		/// Without a content type in gu, every field counts and IsValueRequired decides whether it
		/// is required. With gu set, only fields named in gu.FieldNames count, and each of them is
		/// treated as required. A field counts as missing when it has no default value and its
		/// converted value is empty.
		/// </summary>
		private void CheckRequiredValue(FieldDefinition field, string sourceValue, string convertedValue, string errorMessage, StringBuilder messages, ref bool hasMissingRequired)
		{
			bool isContentTypeField = false;

			try
			{
				if (gu == null)
				{
					isContentTypeField = true;
				}
				else
				{
					isContentTypeField = gu.FieldNames.Contains(field.GetInternalName());
				}

				// For these two field types, the values are split as multi-values and merged into
				// _listCache.bbm without duplicates, trimmed and compared case-insensitively; the empty
				// check first removes the separator text from the converted value.
				if ((field.GetFieldTypeName() == b.y.Є() || field.GetFieldTypeName() == b.y.Ѕ()) && _listCache.bbm.ContainsKey(field))
				{
					StringCollection existingValues = _listCache.bbm[field];

					// The split uses sourceValue, not convertedValue. Example: if existingValues
					// holds "A" and the split gives " a " and "B", only "B" is added, trimmed.
					string[] values = RpcText.SplitRpcMultiValueString(sourceValue);

					foreach (string value in values)
					{
						if (!string.IsNullOrEmpty(value.Trim()) && !ContainsIgnoringCase(existingValues, value))
						{
							existingValues.Add(value.Trim());
						}
					}

					if (isContentTypeField)
					{
						// Only without a content type does the field's own IsValueRequired setting
						// matter.
						bool isRequired = (gu == null) ? field.IsValueRequired() : true;

						// A field with a non-empty GetDefaultValue value is never reported as missing.
						if (isRequired && field.GetDefaultValue() == string.Empty && convertedValue.Replace(b.y.adj(), "").Trim() == string.Empty)
						{
							hasMissingRequired = true;
							messages.AppendLine(b.y.adk() + field.GetDisplayName() + b.y.adl());
						}
					}
				}
				else
				{
					string fieldType = field.GetFieldTypeName();

					// Fields of type b.y.adm() or b.y.л() are never reported as missing, but their
					// errorMessage is still appended in the finally block.
					if (fieldType != b.y.adm() && fieldType != b.y.л())
					{
						if (isContentTypeField)
						{
							bool isRequired = (gu == null) ? field.IsValueRequired() : true;

							// String equality is used, so a null convertedValue is not equal to
							// string.Empty and is not reported as missing.
							if (isRequired && field.GetDefaultValue() == string.Empty && convertedValue == string.Empty)
							{
								hasMissingRequired = true;
								messages.AppendLine(b.y.adk() + field.GetDisplayName() + b.y.adl());
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.adn(), ex.Message);
			}
			finally
			{
				// Runs in finally, so the conversion error is kept even when the check above
				// threw. A blank line separates it from earlier text; for example, "X" followed by
				// the error becomes "X", an empty line, then the error.
				if (errorMessage != string.Empty)
				{
					if (messages.Length != 0)
					{
						messages.AppendLine();
					}

					messages.AppendLine(errorMessage);
				}
			}
		}

		/// <summary>
		/// The first source registered under a key is kept, and later calls with the same key add
		/// nothing.
		/// </summary>
		private void AddContentTypeSource(string contentTypeKey, ContentTypeSource source)
		{
			if (!_listCache.ContentTypeSources.ContainsKey(contentTypeKey))
			{
				_listCache.ContentTypeSources.Add(contentTypeKey, source);
			}
		}

		/// <summary>
		/// Compares trimmed values with the invariant culture, ignoring case; " Red" matches "red
		/// ", and an empty collection gives false.
		/// </summary>
		private bool ContainsIgnoringCase(StringCollection values, string value)
		{
			bool found = false;
			value = value.Trim();

			foreach (string existing in values)
			{
				if (string.Compare(existing.Trim(), value, true, CultureInfo.InvariantCulture) == 0)
				{
					found = true;
					break;
				}
			}

			return found;
		}

		/// <summary>
		/// Sets iu to Pending, or to Draft when ignoreDraft is false and
		/// __n1c5b1d8e326d96069b1abf1a() is true. A recognised trimmed status then overrides that
		/// value. An unknown non-null status keeps the default and returns the b.y.adh() message; a
		/// null status returns an empty string.
		/// </summary>
		private string mv(string status, bool ignoreDraft)
		{
			string message = "";
			try
			{
				iu = SPContentApprovalStatusType.Pending;
				if (!ignoreDraft && _destinationList.__n1c5b1d8e326d96069b1abf1a())
				{
					iu = SPContentApprovalStatusType.Draft;
				}

				if (status != null)
				{
					if (string.Compare(b.y.adb(), status.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						iu = SPContentApprovalStatusType.Approved;
					}
					else if (string.Compare(b.y.adc(), status.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						iu = SPContentApprovalStatusType.Denied;
					}
					else if (string.Compare(b.y.ade(), status.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						iu = SPContentApprovalStatusType.Pending;
					}
					else if (string.Compare(b.y.adf(), status.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						iu = SPContentApprovalStatusType.Draft;
					}
					else if (string.Compare(b.y.adg(), status.Trim(), true, CultureInfo.InvariantCulture) == 0)
					{
						iu = SPContentApprovalStatusType.Scheduled;
					}
					else
					{
						message = string.Format(b.y.adh(), status);
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.adi(), ex.Message);
			}

			return message;
		}

		/// <summary>
		/// True only when DoesContinueWithWarnings is off and ubryP is set.
		/// </summary>
		private bool HasBlockingWarnings
		{
			get
			{
				if (!_taskSettings.Metadata.DoesContinueWithWarnings)
				{
					if (ubryP)
					{
						return true;
					}
				}

				return false;
			}
		}

		/// <summary>
		/// Builds the details without sending them; item is not read. Flags start at UpdateNone and
		/// are added only when _x64updater is non-null and its bbs is true. SuppressVersion comes
		/// from FileOptions.VersionSuppressRequired.
		/// </summary>
		private SPMetadataUpdateDetails mx(DocumentItemData item)
		{
			SPMetadataUpdateDetails details = null;

			try
			{
				details = new SPMetadataUpdateDetails();

				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				details.SuppressVersion = _taskSettings.FileOptions.VersionSuppressRequired;
				details.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

				if (_x64updater != null && _x64updater.bbs)
				{
					// Approval status is added only when __ne8c9393ff2519c6b3e0ef511() is true and
					// FileContentApprovalStatus is not the option with value 5. It copies iu as
					// last set by mv, together with iv.
					if (_destinationList.__ne8c9393ff2519c6b3e0ef511() && _taskSettings.Metadata.FileContentApprovalStatus != (MetadataContentApprovalStatusOptions)5)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
						details.ApprovalStatusType = iu;
						details.Comment = iv;
					}

					if (_taskSettings.Metadata.ImportFileCreatedDate || _taskSettings.Metadata.ImportFileModifiedDate)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

						if (_taskSettings.Metadata.ImportFileCreatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;

							// A UTC created date equal to DateTime.MinValue counts as unset, so
							// the local createdDate is sent with Local kind instead.
							if (createdDateUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.CreatedKind = DocKITListManagement12.DateTimeKind.Local;
								details.Created = createdDate;
							}
							else
							{
								details.CreatedKind = DocKITListManagement12.DateTimeKind.Utc;
								details.Created = createdDateUtc;
							}
						}

						if (_taskSettings.Metadata.ImportFileModifiedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;

							// Same rule for the modified date: hq at DateTime.MinValue falls back
							// to hp with Local kind.
							if (hq.CompareTo(DateTime.MinValue) == 0)
							{
								details.ModifiedKind = DocKITListManagement12.DateTimeKind.Local;
								details.Modified = hp;
							}
							else
							{
								details.ModifiedKind = DocKITListManagement12.DateTimeKind.Utc;
								details.Modified = hq;
							}
						}
					}

					// The user update is added when hy or hz differs from b.y.acc(). When neither
					// import setting is on, the else branch still selects LastModifiedBy. Both hy
					// and hz are copied in every case.
					if (hy != b.y.acc() || hz != b.y.acc())
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

						if (_taskSettings.Metadata.ImportFileCreatedBy && _taskSettings.Metadata.ImportFileModifiedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						else if (_taskSettings.Metadata.ImportFileCreatedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
						}
						else
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
						}

						details.CreatedBy = hy;
						details.ModifiedBy = hz;
					}
				}
			}
			catch (Exception ex)
			{
				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.acg(), new object[] { b.y.ada(), ex.Message });
			}

			return details;
		}

		/// <summary>
		/// Builds the same details as mx, then sends them through _x64updater.LoCwbZ. When
		/// _x64updater is null or its bbs is false, the details stay UpdateNone and the method
		/// returns true.
		/// </summary>
		private bool my(DocumentItemData item)
		{
			bool updated = true;
			SPMetadataUpdateDetails details = null;

			try
			{
				details = new SPMetadataUpdateDetails();

				details.UpdateType = SPMetadataUpdateType.UpdateNone;
				// Forced to true here, where mx takes it from FileOptions.VersionSuppressRequired.
				details.SuppressVersion = true;
				details.AllowUnsafeUpdates = _taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

				if (_x64updater != null && _x64updater.bbs)
				{
					if (_destinationList.__ne8c9393ff2519c6b3e0ef511() && _taskSettings.Metadata.FileContentApprovalStatus != (MetadataContentApprovalStatusOptions)5)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
						details.ApprovalStatusType = iu;
						details.Comment = iv;
					}

					if (_taskSettings.Metadata.ImportFileCreatedDate || _taskSettings.Metadata.ImportFileModifiedDate)
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

						if (_taskSettings.Metadata.ImportFileCreatedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;

							if (createdDateUtc.CompareTo(DateTime.MinValue) == 0)
							{
								details.CreatedKind = DocKITListManagement12.DateTimeKind.Local;
								details.Created = createdDate;
							}
							else
							{
								details.CreatedKind = DocKITListManagement12.DateTimeKind.Utc;
								details.Created = createdDateUtc;
							}
						}

						if (_taskSettings.Metadata.ImportFileModifiedDate)
						{
							details.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;

							if (hq.CompareTo(DateTime.MinValue) == 0)
							{
								details.ModifiedKind = DocKITListManagement12.DateTimeKind.Local;
								details.Modified = hp;
							}
							else
							{
								details.ModifiedKind = DocKITListManagement12.DateTimeKind.Utc;
								details.Modified = hq;
							}
						}
					}

					if (hy != b.y.acc() || hz != b.y.acc())
					{
						details.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
						if (_taskSettings.Metadata.ImportFileCreatedBy && _taskSettings.Metadata.ImportFileModifiedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
						}
						else if (_taskSettings.Metadata.ImportFileCreatedBy)
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
						}
						else
						{
							details.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
						}

						details.CreatedBy = hy;
						details.ModifiedBy = hz;
					}

					if (details.UpdateType != SPMetadataUpdateType.UpdateNone)
					{
						// Nothing is sent when no update was requested, and the method then
						// returns true; it returns false only when _x64updater.LoCwbZ fails or an exception
						// is caught.
						updated = _x64updater.LoCwbZ(item, details);
					}
				}
			}
			catch (Exception ex)
			{
				updated = false;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.acg(), new object[] { b.y.ada(), ex.Message });
			}

			return updated;
		}
	}
}
