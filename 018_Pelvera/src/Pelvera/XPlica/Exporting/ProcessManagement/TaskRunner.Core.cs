/*
 * Turns text values of managed-metadata (taxonomy) fields into term references and writes them to
 * a remote file, folder or list item. It also prepares and fills list items that receive imported
 * files as attachments, exports list-item attachments as files, and normalises separator-wrapped
 * column values by data type. SetMetadataValueForTaxonomy resolves or creates terms, through
 * CreateUnavailableTermUsingRom when fill-in is allowed, and writes both the visible field and its
 * related field through SetTaxonomyValue. BeginFileAsListItemAttachmentExport must run before the
 * attachment is added, because it resets and locates _targetItem. The members share instance state
 * such as _targetItem, _unresolvedTaxonomyFields and the _action* tracking fields.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Error;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.BulkDocumentActions;
using Pelvera.XPlica.Exporting.Model.Repair;
using Pelvera.XPlica.Exporting.ProcessManagement.BulkDocumentActions;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement14;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region Private methods
		/// <summary>
		/// Returns an error message, or an empty string on success, and sets compiledValue to the
		/// Label~Guid form of the resolved terms; reading and writing failures are logged instead
		/// of thrown, so callers must check the returned string.
		/// </summary>
		internal string SetMetadataValueForTaxonomy(RemoteObject remoteObject, XPlicaFieldBase field, string value, out string compiledValue)
		{
			// The source site's default language replaces this value before any use, and only the
			// Keywords lookup in the multi-value branch reads it.
			int localeId = 100;
			string error = string.Empty;
			string termValues = string.Empty;
			compiledValue = string.Empty;
			string errorValues = string.Empty;
			string termNames = string.Empty;

			// Field types other than the two taxonomy kinds fall to the default case, which writes
			// nothing and returns an empty error.
			switch (field.Type)
			{
				case AttributeValues.AttributeType_TaxonomyFieldType:
					if (!string.IsNullOrEmpty(value))
					{
						string tempValue = string.Empty;
						// wssId is never changed after this, so every written value carries -1 as
						// its lookup id.
						int wssId = -1;
						try
						{
							#region TaxonomyFieldType
							localeId = field.TaxonomyCore.SourceSiteDefaultLanguage;
							tempValue = value.Trim();
							value = string.Empty;

							// A single-value field rejects any input with a semicolon after the
							// first character, for example "A;B", before any term lookup.
							if (tempValue.IndexOf(';') > 0)
								error = ErrorMessages.FieldWithMultipleValues1 + field.InternalName + ErrorMessages.FieldWithMultipleValues2;
							else
							{
								if (field != null)
								{
									// The term is first searched among existing terms; only when
									// it is missing and the field allows fill-in is creation
									// attempted.
									TermReference termReference = field.AvailableTerm(tempValue);
									if ((termReference == null) && field.AllowFillIn)
									{
										try
										{
											termReference = CreateUnavailableTermUsingRom(field, tempValue);
										}
										catch (UnknownTermPathException ex)
										{
											// An input with characters that term names cannot hold
											// gets a path-specific error instead of the generic
											// invalid-value message below.
											termReference = null;
											error = ErrorMessages.TermNotFoundWithPath1 + tempValue + ErrorMessages.TermNotFoundWithPath2;
										}
										catch (Exception ex)
										{
											termReference = null;
											error = ex.Message;
										}
									}
									if (termReference != null)
									{
										// For a term labelled Red with GUID g, compiledValue
										// becomes "Red" + Chars.Tilde + g, and termNames becomes
										// "-1" + Chars.Majorseperator + that text.
										compiledValue = termReference.Label + Chars.Tilde + termReference.TermGuid;
										termNames = wssId + Chars.Majorseperator + compiledValue;
										value = string.IsNullOrEmpty(termNames) ? tempValue : termNames;
									}
									else if (string.IsNullOrEmpty(error))
									{
										errorValues = tempValue;
										error = ErrorMessages.InvalidTaxonomyFieldValue1 + errorValues + ErrorMessages.InvalidTaxonomyFieldValue2 + field.InternalName + ErrorMessages.InvalidTaxonomyFieldValue3;
									}

									// The destination is written only when the term resolved
									// without error; otherwise the item keeps its current value.
									if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termNames))
									{
										try
										{
											termValues = termNames;
											string hiddenvalue = compiledValue;

											// Because wssId stays -1, each field that gets a value
											// here is recorded once in the shared unresolved list.
											if (wssId == -1 && !_unresolvedTaxonomyFields.Contains(field))
											{
												_unresolvedTaxonomyFields.Add(field);
											}

											// The visible field receives the id-prefixed value and
											// the related field receives the plain Label~Guid
											// value, so both must exist on the target.
											SetTaxonomyValue(remoteObject, field.DestinationInternalName, termValues);
											SetTaxonomyValue(remoteObject, field.RelativeField.InternalName, hiddenvalue);
										}
										catch (Exception ex)
										{
											// A failed write is only logged; error stays empty, so
											// the caller still sees success.
											ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryFieldMigration, new string[] { "SetMetadataValueForTaxonomy : Exception for InternalName ", field.InternalName, ex.Message });
										}
									}
								}
								else
									error = ErrorMessages.TaxonomyFieldIsNull1 + field.InternalName + ErrorMessages.TaxonomyFieldIsNull2;
							}
							#endregion
						}
						catch (Exception ex)
						{
							// Any unexpected failure, including lookups on field.TaxonomyCore, is
							// logged and the returned error keeps whatever was set before.
							value = tempValue;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryValidateTaxonomyList, ex.Message);
						}
					}
					else
					{
						string defaultValueGuidsTerm = string.Empty;
						// An empty input gets a default only for required fields or columns named
						// in the destination content type's reference template; a per-task default
						// wins over the field's own default.
						if (field.IsRequired || (this._destinationContentType != null && this._destinationContentType.ReferenceTemplateColumnNames.Contains(field.DestinationInternalName)))
						{
							if (_defaultMetadataCollection != null && _defaultMetadataCollection.ContainsKey(field.DestinationInternalName))
								defaultValueGuidsTerm = _defaultMetadataCollection[field.DestinationInternalName];
							else
								defaultValueGuidsTerm = field.DefaultValueGuidsTerm;

							if (string.IsNullOrEmpty(defaultValueGuidsTerm))
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.RequiredProcessID, Errors.RequiredCategory, new string[] { field.InternalName, ErrorMessages.NoDefaultValueIsProvid });
							}
						}
						// The write happens even when no default was found, so an empty input
						// writes an empty string to the destination field.
						SetTaxonomyValue(remoteObject, field.DestinationInternalName, defaultValueGuidsTerm);
					}
					break;
				case AttributeValues.AttributeType_TaxonomyFieldTypeMulti:
					if (!string.IsNullOrEmpty(value))
					{
						#region TaxonomyFieldTypeMulti
						string tempValue = string.Empty;
						string term = string.Empty;
						int wssId = -1;

						try
						{
							localeId = field.TaxonomyCore.SourceSiteDefaultLanguage;

							tempValue = value.Trim();
							value = string.Empty;
							if (field != null)
							{
								string[] taxonomyFieldValues = null;
								// Empty segments are dropped, so "A;;B;" is handled as the two
								// values A and B.
								taxonomyFieldValues = tempValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
								if (taxonomyFieldValues != null)
								{
									foreach (string values in taxonomyFieldValues)
									{
										TermReference termReference = null;
										// The Keywords field is resolved through its keyword list
										// and never creates terms, even when fill-in is allowed.
										if (string.Equals(field.DestinationInternalName, AttributeValues.AttributeName_Keywords, StringComparison.InvariantCultureIgnoreCase))
										{
											termReference = field.TaxonomySettings.KeywordTaxonomyList.TaxonomyField.GetAvailableKeyword(field.TaxonomyCore.WebURL, values, new Guid(field.TaxonomyCore.TaxonomySiteId));

											// When the keyword list has no match, the term store
											// is searched by label through _x64updater, but only
											// if that updater exists and may update system
											// metadata.
											if (termReference == null && _x64updater != null && _x64updater.CanUpdateSystemMetadata)
											{
												TermDetails[] terms = _x64updater.GetTermsByLabel(field.TaxonomyCore.Web.ApplicationGuid, field.TaxonomyCore.WebURL, values, localeId);
												TermDetails availableTerm = null;
												if (terms != null && terms.Length > 0)
												{
													// A value containing the keyword delimiter is
													// treated as a path and compared with each
													// candidate's TermPath after its colons are replaced
													// by that delimiter; otherwise only labels are
													// compared, ignoring case and outer spaces.
													if (values.Contains(Chars.KeywordDelimiter))
													{
														foreach (TermDetails x in terms)
														{
															if (string.Equals(x.TermPath.Replace(Chars.Colon, Chars.KeywordDelimiter).Trim(), values.Trim(), StringComparison.InvariantCultureIgnoreCase))
															{
																availableTerm = x;
																break;
															}
														}
													}
													else
													{
														foreach (TermDetails td in terms)
														{
															if (string.Equals(td.TermLabel.Trim(), values.Trim(), StringComparison.InvariantCultureIgnoreCase))
															{
																availableTerm = td;
																break;
															}
														}
													}
												}
												if (availableTerm != null)
												{
													termReference = new TermReference(availableTerm.TermLabel, availableTerm.TermGUID, availableTerm.TermPath);
												}
											}
										}
										else
										{
											// Non-keyword fields follow the same
											// lookup-then-create order as the single-value branch,
											// but each value is handled separately.
											termReference = field.AvailableTerm(values);
											if ((termReference == null) && field.AllowFillIn)
											{
												try
												{
													termReference = CreateUnavailableTermUsingRom(field, values);
												}
												catch (UnknownTermPathException ex)
												{
													termReference = null;
													// Values rejected for invalid characters are
													// collected here and reported together after the
													// loop.
													termNames = termNames + values + Chars.Semicolon;
												}
												catch (Exception ex)
												{
													termReference = null;
													// Any other creation failure stops later unresolved
													// values from being collected in errorValues and
													// blocks the write below.
													error = ex.Message;
												}
											}
										}

										if (termReference != null)
										{
											// After terms Red (g1) and Blue (g2), compiledValue is
											// "Red~g1;Blue~g2", with Chars.Tilde and
											// Chars.Semicolon as the separators.
											compiledValue += string.Format("{0}{1}{2}", (string.IsNullOrWhiteSpace(compiledValue) ? "" : Chars.Semicolon), termReference.Label, Chars.Tilde + termReference.TermGuid);
											// Each entry here has the form -1, Tilde, label,
											// Tilde, GUID, and entries are joined by
											// Chars.Majorseperator; the single-value branch puts
											// Majorseperator after the -1 instead.
											termValues += string.Format("{0}{1}{2}", new object[] { (string.IsNullOrWhiteSpace(termValues) ? "" : Chars.Majorseperator), wssId, Chars.Tilde + termReference.Label + Chars.Tilde + termReference.TermGuid });

											value = string.IsNullOrEmpty(termValues) ? tempValue : termValues;
										}
										else if (string.IsNullOrEmpty(error))
										{
											errorValues = errorValues + values + Chars.Semicolon;
										} 
									}
								}

								// Resolved values are written even when other values in the same
								// input failed to resolve, so a partial set can reach the target
								// while an error is still returned.
								if (string.IsNullOrEmpty(error) && !string.IsNullOrEmpty(termValues))
								{
									try
									{
										string hiddenvalues = compiledValue;

										if (wssId == -1 && !_unresolvedTaxonomyFields.Contains(field))
										{
											_unresolvedTaxonomyFields.Add(field);
										}

										SetTaxonomyValue(remoteObject, field.DestinationInternalName, termValues);
										SetTaxonomyValue(remoteObject, field.RelativeField.InternalName, hiddenvalues);
									}
									catch (Exception ex)
									{
										ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryFieldMigration, new string[] { "SetMetadataValueForTaxonomy : Exception for InternalName", field.InternalName, ex.Message });
									}
								}

								// Path errors take precedence over values that were simply not
								// found, and either one replaces an error already set by a
								// creation failure.
								if (!string.IsNullOrEmpty(termNames))
									error = ErrorMessages.TermNotFoundWithPath3 + field.InternalName + ".Term Names" + termNames;
								else if (!string.IsNullOrEmpty(errorValues))
									error = ErrorMessages.TermNotFoundWithPath3 + field.InternalName + ".Term Values" + errorValues;
							}
							else
								error = ErrorMessages.TaxonomyFieldIsNull1 + field.InternalName + ErrorMessages.TaxonomyFieldIsNull2;
						}
						catch (Exception ex)
						{
							value = tempValue;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryValidateTaxonomyList, ex.Message);
						}
						#endregion
					}
					else
					{
						string defaultValueName = string.Empty;
						if (field.IsRequired || (this._destinationContentType != null && this._destinationContentType.ReferenceTemplateColumnNames.Contains(field.DestinationInternalName)))
						{
							if (_defaultMetadataCollection != null && _defaultMetadataCollection.ContainsKey(field.DestinationInternalName))
								defaultValueName = _defaultMetadataCollection[field.DestinationInternalName];
							else
								defaultValueName = field.DefaultValueGuidsTerm;

							if (string.IsNullOrEmpty(defaultValueName))
							{
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.RequiredCategory, new string[] { field.InternalName, ErrorMessages.NoDefaultValueIsProvid });
							}
						}
						SetTaxonomyValue(remoteObject, field.DestinationInternalName, defaultValueName);
					}
					break;
				default: break;
			}
			return error;
		}

		/// <summary>
		/// Writes a raw taxonomy value to a file, folder or list item, adding the "1;#" prefix that
		/// older list versions need.
		/// </summary>
		internal void SetTaxonomyValue(RemoteObject remoteObject, string internalName, string compiledValue)
		{
			// The type test compares exact runtime types, so subclasses of these three types, and
			// any other object, are skipped without a write.
			if (typeof(RemoteFile).Equals(remoteObject.GetType()))
			{
				RemoteFile file = null;
				file = remoteObject as RemoteFile;
				// Files in lists from SharePoint Foundation 2010 onward take the value as given;
				// for earlier versions, "X" is written as "1;#X".
				if (file.ParentList.SharePointVersion >= SharePointVersion.SPFoundation2010)
				{
					file.SetValue(internalName, compiledValue);
				}
				else
					file.SetValue(internalName, "1;#" + compiledValue);
				file = null;
			}
			else if (typeof(RemoteFolder).Equals(remoteObject.GetType()))
			{
				RemoteFolder folder = null;
				folder = remoteObject as RemoteFolder;
				// Folders get the prefix only when the list is pre-2010 and its TemplateId is 1;
				// list items never get it.
				if ((folder.ParentList.SharePointVersion < SharePointVersion.SPFoundation2010) && (folder.ParentList.TemplateId == 1))
				{
					compiledValue = "1;#" + compiledValue;
				}
				folder.SetValue(internalName, compiledValue);
				folder = null;
			}
			else if (typeof(RemoteListItem).Equals(remoteObject.GetType()))
			{
				RemoteListItem item = null;
				item = remoteObject as RemoteListItem;
				item.SetValue(internalName, compiledValue);
			}
		}

		/// <summary>
		/// Creates the missing part of a term path under the deepest existing ancestor and returns
		/// the new reference, or null when nothing needed creating or fill-in is off.
		/// </summary>
		internal static TermReference CreateUnavailableTermUsingRom(XPlicaFieldBase field, string taxonomyFieldValue)
		{
			TermReference termRef = null;
			string msg = string.Empty;

			// A null field or one without fill-in skips every step and returns null without
			// throwing.
			if (field != null && field.AllowFillIn)
			{
				string[] splittedTerms = taxonomyFieldValue.Split(new string[] { Chars.KeywordDelimiter }, StringSplitOptions.RemoveEmptyEntries);
				String namesToBeCreated = String.Empty;
				Guid parentTermId = Guid.Empty;
				string parenttermguid = parentTermId.ToString();
				bool IsValidTermName = true;
				bool IsInvalidCharactersPresentinInput = false;

				try
				{
					for (int i = 0; i < splittedTerms.Length; i++)
					{
						// Segments containing a double quote, semicolon, angle bracket or pipe
						// make the whole path invalid.
						if (splittedTerms[i].IndexOfAny(new char[] { '\"', ';', '<', '>', '|' }) != -1)
						{
							IsInvalidCharactersPresentinInput = true;
							IsValidTermName = false;

							break;
						}
					}
				}
				catch (Exception ex)
				{
					IsValidTermName = false;
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryValidateTaxonomyList, new string[] { "Unable check invalid characters present in the text : ", ex.Message });
				}


				if (IsInvalidCharactersPresentinInput)
				{
					// Invalid characters throw UnknownTermPathException, which both taxonomy
					// branches above catch and report as a path error.
					throw new UnknownTermPathException(taxonomyFieldValue);
				}

				// Walks the path from the root and stops at the first prefix that does not exist
				// yet.
				for (int i = 0; i < splittedTerms.Length; i++)
				{

					try
					{
						if (IsValidTermName == false)
						{
							break;
						}

						// For segments A, B, C and i = 1, the lookup path is the delimiter
						// followed by A, delimiter, B.
						string currentPath = Chars.KeywordDelimiter + string.Join(Chars.KeywordDelimiter, splittedTerms, 0, (i + 1));
						TermReference tRef = field.AvailableTerm(currentPath);

						if (tRef == null)
						{
							// If A exists but A/B does not, namesToBeCreated is B and C joined by
							// the delimiter, and the parent is A's GUID; if A is missing, the
							// parent stays the empty GUID's string.
							namesToBeCreated = string.Join(Chars.KeywordDelimiter, splittedTerms, i, splittedTerms.Length - i);
							break;
						}
						else
						{
							// The GUID of the deepest existing ancestor becomes the parent for
							// creation.
							parenttermguid = tRef.TermGuid;
						}
					}
					catch (Exception ex)
					{
						// A lookup failure sets a message that makes the method throw at the end,
						// and the next iteration stops the walk.
						IsValidTermName = false;
						msg = ErrorMessages.InvalidTermExceptionInTheTermStore;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryValidateTaxonomyList, new string[] { "Unable check for valid term name  : ", ex.Message });
					}
				}



				try
				{
					if (IsValidTermName)
					{
						if (!string.IsNullOrEmpty(namesToBeCreated))
						{
							// When every prefix already exists, namesToBeCreated stays empty,
							// nothing is created and the method returns null.
							termRef = field.CreateTerm(parenttermguid, namesToBeCreated);
						}
					}
				}
				catch (Exception ex)
				{
					msg = ex.Message;
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ProcessID, Errors.ExceptionCategoryValidateTaxonomyList, ex.Message);
				}
			}
			// Lookup and creation failures are logged first and then raised as
			// ApplicationException, which callers turn into the field's error text.
			if (!string.IsNullOrWhiteSpace(msg))
				throw new ApplicationException(msg);
			return termRef;
		}

		/// <summary>
		/// Decides whether a list item should receive the file as an attachment and, for updates,
		/// finds the existing item by reference columns; false means the item must not be imported.
		/// </summary>
		private bool BeginFileAsListItemAttachmentExport(RemoteFolder destinationFolder, RemoteFile file)
		{
			bool result = true;
			// The target and the version flag are reset on each call, so a stale item from an
			// earlier file is never reused.
			_targetItem = null;
			object targetObject = null;
			RemoteObjectType type = new RemoteObjectType();
			_versionSuppressRequired = false;
			/*Bug_49914 Start External list import*/
			Dictionary<XPlicaFieldBase, string> referenceFieldList = new Dictionary<XPlicaFieldBase, string>();
			/*Bug_49914 End External list import*/
			try
			{
				// Lists with TemplateId 1 skip all checks and return true with no target item.
				if (_destinationList.TemplateId != 1)
				{
					_isPreExportActionDone = false;
					GetUploadFileName(file.FileName);

					// DoNotImport returns true with _targetItem still null, so the caller adds no
					// attachment.
					if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.DoNotImport)
					{
						return true;
					}
					if (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.Update)
					{
						/*Bug_49914 Start External list import*/
						if (!string.IsNullOrEmpty(_sourceReferenceColumnName))
						{
							_referenceFields = new NameValueCollection();
							// Each comma-separated reference column is resolved on both sides, and
							// its value is read from the source file.
							foreach (string columnName in _sourceReferenceColumnName.Split(','))
							{
								GetSourceAssociateReferenceField(columnName.Trim());
								GetDestinationAssociateReferenceField(columnName.Trim(), columnName.Trim());
								GetReferenceValue(file, columnName);
								if (_sourceReferenceField == null)
								{
									// A missing source or destination reference field records
									// result -700, counts an item error, updates the tracking
									// totals and stops the loop.
									_actionResult = -700;
									_actionRemarks = "";
									_actionStatus = ErrorMessages.sourceReferenceField + columnName + ErrorMessages.refereceFieldNotFound;
									_entryItemErrors++;
									TrackImportProcess();
									TrackTaskProcessDetails();
									TrackListItemProcessCount();
									result = false;
									break;
								}
								if (_destinationReferenceField == null)
								{
									_actionResult = -700;
									_actionRemarks = "";
									_actionStatus = ErrorMessages.sourceReferenceField + columnName + ErrorMessages.noDestinnationField;
									_entryItemErrors++;
									TrackImportProcess();
									TrackTaskProcessDetails();
									TrackListItemProcessCount();
									result = false;
									break;
								}
								// _referenceFields is keyed by the source field's destination name
								// and keeps the raw value, even when it is empty.
								_referenceFields.Set(_sourceReferenceField.DestinationInternalName, _sourceReferenceValue);
								if (_sourceReferenceValue != string.Empty && _sourceReferenceValue != null)
								{
									// Only non-empty values are HTML-encoded into the query list;
									// if the same destination field appears twice, Dictionary.Add
									// throws and the outer catch returns false.
									referenceFieldList.Add(_destinationReferenceField, System.Web.HttpUtility.HtmlEncode(_sourceReferenceValue));
								}
								_sourceReferenceField = null;
								_destinationReferenceField = null;
							}
							// The query is built even after a failed column, but the lookup below
							// runs only while result is still true.
							PrepareCAMLQuery(referenceFieldList);
							if (result)
							{
								// Only a match that comes back as a list item becomes the target;
								// a file or folder match leaves _targetItem null.
								targetObject = destinationFolder.GetItemFromReference(_exportQuery, ref type, SPViewScope.Default);
								if (type == RemoteObjectType.ListItem)
								{
									_targetItem = targetObject as RemoteListItem;
								}
								// Both listed options return true, and any other option also ends
								// with result true while keeping the found item.
								if (_targetItem != null && _targetItem.CanSetValue())
								{
									switch (_taskSettings.ItemOptions.Option)
									{
										case ItemOptions.ExistingItemSettingsOptions.Overwrite:
											return true;
										case ItemOptions.ExistingItemSettingsOptions.CreateNewVersion:
											return true;
										default:
											break;
									}
								}
							}
						}
						else
						{
							// With no reference column configured, the update fails only when the
							// template check found no reference column; otherwise true is returned
							// with no target.
							if (this._isNoReferenceColumnFound)
							{
								result = false;
								_actionResult = -700;
								_actionStatus = ErrorMessages.ReferenceColumnNotFound + _taskSettings.ItemOptions.ReferenceTemplateName + ErrorMessages.ForUpdateOption;
								_actionRemarks = _referenceColumnRemarks;
								_entryItemErrors++;
								TrackImportProcess();
								TrackTaskProcessDetails();
								TrackListItemProcessCount();
							}
						}
						/*Bug_49914 End External list import*/
					}
				}
			}
			catch (Exception ex)
			{
				// Any exception, including a duplicate reference field, makes the method return
				// false after logging.
				result = false;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.MigrationProcessID, Errors.ExceptionCategoryItemMigration, ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Imports a file, or one version of it, as an attachment of a list item that is found or
		/// created first.
		/// </summary>
		private void ImportFileAsListItemAttachment(RemoteFolder destinationFolder, object sourceFile, string FileName, double innerProcessIndex, Stream content, double fileSize)
		{
			RemoteFile sourceRemoteFile = null;
			try
			{
				// Only RemoteFile and XplicaFileVersion sources are recognised; any other type
				// leaves the file null, so the reference lookup fails and is logged.
				if (typeof(RemoteFile).Equals(sourceFile.GetType()))
				{
					sourceRemoteFile = sourceFile as RemoteFile;
				}
				else if (typeof(XplicaFileVersion).Equals(sourceFile.GetType()))
				{
					sourceRemoteFile = (sourceFile as XplicaFileVersion).GetFile();
				}

				// ImportListItem runs only after a true result, and it receives _targetItem by
				// ref, so the attachment goes to whatever item it leaves there.
				if (this.BeginFileAsListItemAttachmentExport(destinationFolder, sourceRemoteFile))
				{
					ImportListItem(null, destinationFolder, false, ref _targetItem, FileName);
				}

				if (this._targetItem != null && content != null)
				{
					// The content is copied into memory from its current position and rewound, so
					// the attachment upload reads from the start of the copy.
					MemoryStream memStream = new MemoryStream();
					content.CopyTo(memStream);
					if (memStream != null)
						memStream.Position = 0;
					// The item is checked out before the attachment is added.
					this._targetItem.CheckOutItem();

					this.AddAttachment(memStream, this._targetItem, FileName);
				}

			}
			catch (Exception ex)
			{
				// Failures set result -801 and are logged; they are not rethrown.
				_actionResult = -801;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryItemMigration, ex.Message);
			}
		}

		/// <summary>
		/// Copies one list-item attachment into the destination folder as a document and imports it
		/// with the source item's modified date.
		/// </summary>
		private void MigrateAttachmentsAsFile(string attachmentPath, RemoteListItem sourceItem, RemoteFolder destinationFolder)
		{
			try
			{
				string filename = string.Empty;
				Stream content = null;
				content = sourceItem.GetAttachmentContentStream(attachmentPath);
				// Rewinding requires a seekable stream; a non-seekable one throws and is only
				// logged.
				content.Position = 0;
				_fileSize = GetSizeFromBytesToKB(content.Length);
				_actionFileSize = _fileSize.ToString();
				// The size is counted in the run totals before the upload, so a failure after this
				// point still counts it.
				_totalSize += _fileSize;
				// The file name is the text after the last directory separator; a path with no
				// separator is used whole.
				filename = attachmentPath.Substring(attachmentPath.LastIndexOf(Chars.DirectorySeparator) + 1);
				RemoteFile file = _destinationList.AddItemFile(filename, destinationFolder.Url + Chars.DirectorySeparator + filename, true);
				// The new file is handled by the same ImportFile path as regular files, with inner
				// process index 1.
				this.ImportFile(file, sourceItem.Modified, innerProcessIndex: 1, content: content);
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryAttachmentMigration, ex.Message);
			}
		}

		/// <summary>
		/// Sends the item's attachments through the source request manager as a
		/// ProcessListItemRemote request handled by AttachmentExportHandler.
		/// </summary>
		private void ImportListItemAttachmentAsFile(RemoteListItem sourceItem, RemoteFolder destinationFolder)
		{
			try
			{
				AttachmentExportHandler handler = new AttachmentExportHandler(this, sourceItem.ParentList, sourceItem, destinationFolder, sourceItem.ListItemInfo, sourceItem.Id.ToString());
				_sourceRequestManager.CompleteRequest(RequestType.ProcessListItemRemote, handler, false);
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Errors.ExportProcessID, Errors.ExceptionCategoryAttachmentMigration, ex.Message);
			}
		}


		/// <summary>
		/// Normalises a column value for its data type and returns the input unchanged for unknown
		/// types or on failure.
		/// </summary>
		public string RepairValue(string columnValue, string type)
		{
			string repairedValue = columnValue;
			try
			{
				switch (type)
				{
					case (AttributeValues.DataType_ListItem):
					case (AttributeValues.DataType_User):
					case (EnumDataTypes.News):
					case (EnumDataTypes.Description):
						// Values already wrapped in Chars.Majorseperator at both ends are kept as
						// they are.
						if (columnValue.StartsWith(Chars.Majorseperator) && columnValue.EndsWith(Chars.Majorseperator))
						{
							repairedValue = columnValue;
						}
						else if (columnValue.IndexOf(Chars.Comma) >= 0)
						{
							// A value such as "a,b" is wrapped as Majorseperator, "a,b",
							// Majorseperator; values without a comma are left alone.
							repairedValue = Chars.Majorseperator + columnValue + Chars.Majorseperator;
						}
						else
						{
							repairedValue = columnValue;
						}
						break;

					case (AttributeValues.AttributeType_TaxonomyFieldType):
					case (AttributeValues.AttributeType_TaxonomyFieldTypeMulti):
						// Removing two characters at each end assumes the separator is two
						// characters long.
						if (columnValue.Trim().StartsWith(Chars.Majorseperator))
						{
							columnValue = columnValue.Substring(2);
						}
						if (columnValue.Trim().EndsWith(Chars.Majorseperator))
						{
							// Only the last occurrence is removed, which is the trailing separator
							// because the value ends with it after trimming.
							columnValue = columnValue.Remove(columnValue.LastIndexOf(Chars.Majorseperator), 2);
						}
						if (columnValue.Contains(Chars.Majorseperator))
						{
							// Separators left between terms become commas, so a value of
							// separator, A, separator, B, separator ends as "A" + Chars.Comma +
							// "B".
							repairedValue = columnValue.Replace(Chars.Majorseperator, Chars.Comma);
						}
						else
						{
							repairedValue = columnValue;
						}
						break;
					default:
						repairedValue = columnValue;
						break;
				}
			}

			catch (Exception ex)
			{
				// A null value throws inside the switch and is logged here, and the method then
				// returns the unchanged input.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorMessages.CommonExportFail, Errors.ExceptionCategoryRepairValue, ex.Message);
			}
			return repairedValue;
		}
		#endregion
	}
}
