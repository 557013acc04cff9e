/*
 * Gathers metadata values for a document being imported and converts raw text into values staged
 * on files or list items. CollectFieldValues calls BuildMappedColumnValues once per mapping
 * collection, opens the file's OLE document properties only when the summary or custom collections
 * have entries, and joins all results in a fixed order. ReadColumnValue produces the text for one
 * mapping column according to its type. ResolveFieldValue, ResolveFieldByName and
 * ParseApprovalStatus each convert or look up a single value. Every method here catches its own
 * exceptions and writes them to the active error log instead of letting them propagate.
 */
using System;
using Export.Data;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace App.Importing
{
	public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
	{
		/// <summary>
		/// Builds the full list of field values for one document from every mapping collection in
		/// the mapping set plus any additional columns. If ef is null, the four mapped collections
		/// and the document properties are skipped, and only additional columns can contribute.
		/// Results are appended only after every build step has finished, so an exception during
		/// building leaves the returned list empty rather than partly filled.
		/// </summary>
		private System.Collections.Generic.List<ContentModel.FieldValue> CollectFieldValues(System.Collections.Generic.Dictionary<string, object> additionalColumns, ContentModel.FileIdentity identity, CallbackContracts.DocumentItem item, ContentModel.ContentItem contentItem, ContentModel.ContentTypeId contentType, MappingSet mappings, string filePath)
		{
			System.Collections.Generic.List<ContentModel.FieldValue> values = null;
			DSOFile._OleDocumentProperties properties = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> additionalValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> firstValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> secondValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> thirdValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> fourthValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> summaryValues = null;
			System.Collections.Generic.IEnumerable<ContentModel.FieldValue> customValues = null;
			System.Collections.Generic.Dictionary<string, object> columns = null;
			CallbackContracts.DocumentItem currentItem = null;
			ContentModel.ContentTypeId currentContentType = null;
			ContentModel.FileIdentity currentIdentity = null;
			ContentModel.ContentItem currentContentItem = null;
			MappingSet currentMappings = null;
			string path = filePath;
			try
			{
				// The list is created first so that the catch path still returns a list rather
				// than null.
				values = new System.Collections.Generic.List<ContentModel.FieldValue>();
				currentIdentity = identity;
				columns = additionalColumns;
				currentItem = item;
				currentContentItem = contentItem;
				currentContentType = contentType;
				currentMappings = mappings;
				if ((object)ef != null)
				{
					// These four collections are built with null document properties, so they are
					// resolved without opening the file's OLE properties.
					firstValues = BuildMappedColumnValues(columns, currentIdentity,
						currentItem, currentContentItem, currentContentType,
						currentMappings.hJ5fEZ, path, null);

					secondValues = BuildMappedColumnValues(columns, currentIdentity,
						currentItem, currentContentItem, currentContentType,
						currentMappings.k3dQD, path, null);

					thirdValues = BuildMappedColumnValues(columns, currentIdentity,
						currentItem, currentContentItem, currentContentType,
						currentMappings.NZPHz, path, null);

					fourthValues = BuildMappedColumnValues(columns, currentIdentity,
						currentItem, currentContentItem, currentContentType,
						currentMappings.J0siPZ, path, null);

					// The file is opened only when the summary (EZxhS) or custom (cvu) collection
					// has at least one entry. Otherwise no OLE access happens at all.
					if (currentMappings.EZxhS.Count > 0 || currentMappings.cvu.Count > 0)
					{
						// Failures while opening or reading the document properties are logged and
						// swallowed here. The values already built from the four mapped
						// collections and the additional columns are still returned.
						try
						{
							properties = OpenDocumentProperties(path);
							if ((object)properties != null)
							{
								// Custom and summary values are gated separately, so a file that
								// exposes only one of the two property sets still contributes that
								// set.
								if (CanReadCustomProperties(properties))
								{
									customValues = BuildMappedColumnValues(columns, currentIdentity,
										currentItem, currentContentItem, currentContentType,
										currentMappings.cvu, path, properties);
								}
								if (CanReadSummaryProperties(properties))
								{
									summaryValues = BuildMappedColumnValues(columns, currentIdentity,
										currentItem, currentContentItem, currentContentType,
										currentMappings.EZxhS, path, properties);
								}
								// Called after both property reads. The properties object is not
								// used again in this method.
								CloseDocumentProperties(properties);
							}
						}
						catch (System.Exception ex)
						{
							ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cgg(), new System.Object[] { ImportMessages.cgh(), ex.Message });
						}
					}
				}
				// Additional columns are processed whether or not ef is set, but only when the
				// dictionary exists and has at least one entry. They are mapped through the dzE3J
				// collection.
				if (columns != null && columns.Count > 0)
				{
					additionalValues = BuildColumnValues(columns, currentIdentity,
						currentItem, currentContentItem, currentContentType,
						currentMappings.dzE3J);
				}
				// Concatenation order is summary, custom, the four mapped collections in turn,
				// then additional columns. The position of a value in the returned list follows
				// this order.
				if (summaryValues != null)
				{
					values.AddRange(summaryValues);
				}
				if (customValues != null)
				{
					values.AddRange(customValues);
				}
				if (firstValues != null)
				{
					values.AddRange(firstValues);
				}
				if (secondValues != null)
				{
					values.AddRange(secondValues);
				}
				if (thirdValues != null)
				{
					values.AddRange(thirdValues);
				}
				if (fourthValues != null)
				{
					values.AddRange(fourthValues);
				}
				if (additionalValues != null)
				{
					values.AddRange(additionalValues);
				}
			}
			catch (System.Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cgg(), ex.Message);
			}
			return values;
		}

		/// <summary>
		/// Converts one raw string into the value for a field and stages it on the item under the
		/// field's internal name. The result is the display text, or an exception message if
		/// conversion fails. message carries secondary output from the helpers.
		/// </summary>
		private string ResolveFieldValue(CallbackContracts.DocumentItem item, ContentModel.CacheKey field, string value, out string message)
		{
			string storedValue = String.Empty;
			string result = String.Empty;
			CallbackContracts.DocumentItem currentItem = null;
			ContentModel.CacheKey currentField = null;
			string currentValue = null;
			string itemName = String.Empty;
			message = String.Empty;
			try
			{
				currentItem = item;
				currentField = field;
				currentValue = value;
				// This is an exact runtime type test, so a subclass of ContentFile falls into the
				// else branch and is handled as a ContentItem.
				if (typeof(ContentModel.ContentFile).Equals(currentItem.GetType()))
				{
					ContentModel.ContentFile file = currentItem as ContentModel.ContentFile;
					try
					{
						itemName = file.GetFullUrl();
						// Dispatch is by the field's type name. Three kinds go to dedicated
						// helpers, and every other kind goes through the generic compile path
						// further down.
						if (currentField.GetFieldTypeName() == ImportMessages.cyg())
						{
							result = ApplyResolvedValue(file, currentField, currentValue, out message);
						}
						else if (currentField.GetFieldTypeName() == ImportMessages.cfr() || currentField.GetFieldTypeName() == ImportMessages.awk())
						{
							result = ResolveFieldText(file, currentField, currentValue, out message);
						}
						else if (currentField.GetFieldTypeName() == ImportMessages.cfs())
						{
							// The result text gets the cft() suffix only when it is non-empty. The
							// staged value is message, not storedValue. storedValue (cfu() plus
							// message) is used only in the error log below.
							result = SplitAndResolveValues(currentValue, out message);
							if (!String.IsNullOrEmpty(result))
							{
								result = result + ImportMessages.cft();
							}
							storedValue = ImportMessages.cfu() + message;
							file.StageMetadataValue(currentField.GetInternalName(), message);
						}
						else if (!(String.Equals(currentField.GetDisplayName(), ImportMessages.bkd(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cbp(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cbq(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cfv(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cfw(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.avw(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cbr(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cfx(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.awh(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetInternalName(), ImportMessages.cbo(), StringComparison.InvariantCultureIgnoreCase)))
						{
							// Reached only when the display name doesn't match bkd() and the
							// internal name matches none of the nine listed names, all compared
							// case-insensitively. Fields that do match are left unstaged and
							// return an empty result.
							string fieldType = currentField.GetFieldTypeName();
							if (fieldType == ImportMessages.cfy() || fieldType == ImportMessages.cfz() || fieldType == ImportMessages.cga())
							{
								// For the cfy, cfz and cga field types, the field is marked with
								// DateTimeKind.Local before the value is compiled.
								file.SetSpecialFieldValue(currentField.GetInternalName(), System.DateTimeKind.Local);
							}
							// GetCompiledValue returns the display result and fills message and
							// storedValue through ref. storedValue is then what gets staged.
							result = currentField.GetCompiledValue(currentValue, ref message, ref storedValue, false);
							file.StageMetadataValue(currentField.GetInternalName(), storedValue);
						}
					}
					catch (System.Exception ex)
					{
						// The caller receives the exception text as the result. The log records
						// the item URL, the field display name and whatever storedValue held when
						// the failure happened.
						result = ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cgb(), new System.Object[] { itemName, currentField.GetDisplayName(), storedValue, ex.Message });
					}
					// The file branch returns here. The item branch falls through to the shared
					// return at the end.
					return result;
				}
				else
				{
					// Any item that is not exactly a ContentFile is treated as a ContentItem
					// through an as-cast. The rest of this branch mirrors the file branch.
					ContentModel.ContentItem contentItem = currentItem as ContentModel.ContentItem;
					try
					{
						itemName = contentItem.GetFullUrl();
						if (currentField.GetFieldTypeName() == ImportMessages.cyg())
						{
							result = ApplyResolvedValue(contentItem, currentField, currentValue, out message);
						}
						else if (currentField.GetFieldTypeName() == ImportMessages.cfr() || currentField.GetFieldTypeName() == ImportMessages.awk())
						{
							result = ResolveFieldText(contentItem, currentField, currentValue, out message);
						}
						else if (currentField.GetFieldTypeName() == ImportMessages.cfs())
						{
							result = SplitAndResolveValues(currentValue, out message);
							if (!String.IsNullOrEmpty(result))
							{
								result = result + ImportMessages.cft();
							}
							storedValue = ImportMessages.cfu() + message;
							contentItem.StageMetadataValue(currentField.GetInternalName(), message);
						}
						else if (!(String.Equals(currentField.GetDisplayName(), ImportMessages.bkd(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetDisplayName(), ImportMessages.cbp(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetDisplayName(), ImportMessages.cbq(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetDisplayName(), ImportMessages.cgc(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetDisplayName(), ImportMessages.cgd(), StringComparison.InvariantCultureIgnoreCase) ||
							String.Equals(currentField.GetDisplayName(), ImportMessages.cge(), StringComparison.InvariantCultureIgnoreCase)))
						{
							// In this branch the exclusion test compares six display names (bkd,
							// cbp, cbq, cgc, cgd, cge) instead of internal names, so the set of
							// skipped fields differs between files and items.
							string fieldType = currentField.GetFieldTypeName();
							if (fieldType == ImportMessages.cfy() || fieldType == ImportMessages.cfz() || fieldType == ImportMessages.cga())
							{
								contentItem.SetSpecialFieldValue(currentField.GetInternalName(), System.DateTimeKind.Local);
							}
							result = currentField.GetCompiledValue(currentValue, ref message, ref storedValue, false);
							contentItem.StageMetadataValue(currentField.GetInternalName(), storedValue);
						}
					}
					catch (System.Exception ex)
					{
						result = ex.Message;
						// Same handling as the file branch, but it logs under cgf() instead of
						// cgb().
						ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cgf(), new System.Object[] { itemName, currentField.GetDisplayName(), storedValue, ex.Message });
					}
				}
			}
			catch (System.Exception ex)
			{
				// Catches failures before either branch runs, such as a null item throwing on
				// GetType(). The exception text becomes the result.
				result = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cgb(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Produces the text for one mapping column by testing column.type against a fixed sequence
		/// of kinds: rename expression, constant, date, property bag, additional column, and
		/// finally summary properties. The first match wins. message explains why a value could not
		/// be read. The return value is never null.
		/// </summary>
		private string ReadColumnValue(Pelvera.DocKIT.Controls.MappingColumns mapping, System.Collections.Generic.Dictionary<string, System.Object> additionalColumns, string filePath, DSOFile._OleDocumentProperties documentProperties, out string message)
		{
			string result = string.Empty;
			Pelvera.DocKIT.Controls.MappingColumns column = null;
			System.Collections.Generic.Dictionary<string, System.Object> columns = null;
			string path = string.Empty;
			DSOFile._OleDocumentProperties properties = null;

			try
			{
				column = mapping;
				columns = additionalColumns;
				path = filePath;
				properties = documentProperties;
				message = string.Empty;


				// These type comparisons ignore case, apart from the additional-column test
				// further down, which uses case-sensitive equality.
				if (string.Equals(column.type, ImportMessages.aww(), StringComparison.InvariantCultureIgnoreCase))
				{
				#region Custom Columns
					// The column source is treated as an expression and evaluated against the
					// additional columns and the file path.
					result = ProcessRenameExpression(column.Source, columns, path, out message);
				#endregion
				}
				else if (string.Equals(column.type, ImportMessages.awv(), StringComparison.InvariantCultureIgnoreCase))
				{
				#region Constant Columns
					// For constant columns the configured source text itself is the value.
					result = column.Source;
				#endregion
				}
				else if (string.Equals(column.type, ImportMessages.awu(), StringComparison.InvariantCultureIgnoreCase))
				{
				#region Date Columns
					// Every occurrence of cfp() is removed and the rest is trimmed to form the
					// key. The same trimmed text is passed to the readers.
					string s = column.Source.Replace(ImportMessages.cfp(), "");
					string key = s.Trim();

					if (key == ImportMessages.cas() || key == ImportMessages.cat())
					{
						// dt is seeded with the current time before being passed by ref. The final
						// text uses DateTime.ToString(), which applies the current culture's
						// default format.
						DateTime dt = DateTime.Now;
						message = ReadFileDate(path, s.Trim(), ref dt);
						result = dt.ToString();
					}
					else if (key == ImportMessages.avw() || key == ImportMessages.cbd())
					{
						// The avw and cbd keys are read as string document properties. A key that
						// matches none of the four leaves both result and message empty.
						string propertyValue = string.Empty;
						message = ReadDocumentProperty(path, s.Trim(), ref propertyValue);
						result = propertyValue.ToString();
					}

				#endregion
				}
				else if (string.Equals(column.type, ImportMessages.awt(), StringComparison.InvariantCultureIgnoreCase))
				{
					#region Property Bag Columns
					DSOFile.CustomProperty customProperty = null;

					// When custom properties cannot be read, the value stays empty and message is
					// built from caw(), the source name, cax() and the path. Any failure in the
					// lookup or the conversion lands in the outer catch, which copies the
					// exception text into message.
					if (CanReadCustomProperties(properties))
					{
						customProperty = properties.CustomProperties[column.Source];
						result = customProperty.Value.ToString();
					}
					else
					{
						message = ImportMessages.caw() + column.Source + ImportMessages.cax() + path;
					}

					#endregion
				}
				else if (string.Equals(column.type, ImportMessages.awr()))
				{
					#region Additional Columns
					// The dictionary is looked up by the source lowercased with the current
					// culture, so keys must be stored lowercase to match. For example, source
					// "Dept" matches key "dept". A missing key leaves the result empty without
					// setting a message.
					if (columns != null && columns.Count > 0)
					{
						if (columns.ContainsKey(column.Source.ToLower()))
						{
							result = columns[column.Source.ToLower()].ToString().Trim();
						}
					}
					#endregion

				}
				else if (CanReadSummaryProperties(properties))
				{
					// Fallback for every other column type. When summary properties are
					// unreadable, the result stays empty and no message is set. Sources are
					// matched by exact, case-sensitive equality, and an unmatched source yields an
					// empty string.
					string source = column.Source;
					if (source == ImportMessages.avw())
					{
						result = properties.SummaryProperties.Author;
					}
					else if (source == ImportMessages.avx())
					{
						result = properties.SummaryProperties.Category;
					}
					else if (source == ImportMessages.avz())
					{
						result = properties.SummaryProperties.Comments;
					}
					else if (source == ImportMessages.awa())
					{
						result = properties.SummaryProperties.Company;
					}
					else if (source == ImportMessages.avy())
					{
						result = properties.SummaryProperties.Keywords;
					}
					else if (source == ImportMessages.awb())
					{
						result = properties.SummaryProperties.Manager;
					}
					else if (source == ImportMessages.avv())
					{
						result = properties.SummaryProperties.Subject;
					}
					else if (source == ImportMessages.avu())
					{
						result = properties.SummaryProperties.Title;
					}
					else if (source == ImportMessages.aux())
					{
						result = properties.SummaryProperties.ApplicationName;
					}
					else if (source == ImportMessages.auy())
					{
						// Numeric counts are converted to text. Text properties such as Author are
						// assigned directly and may be null, which the check at the end turns into
						// an empty string.
						result = properties.SummaryProperties.ByteCount.ToString();
					}
					else if (source == ImportMessages.auz())
					{
						result = properties.SummaryProperties.CharacterCount.ToString();
					}
					else if (source == ImportMessages.ava())
					{
						result = properties.SummaryProperties.CharacterCountWithSpaces.ToString();
					}
					else if (source == ImportMessages.aus())
					{
						// The date and thumbnail properties are null-checked before ToString(), so
						// an absent value yields an empty string.
						if (properties.SummaryProperties.DateCreated != null)
						{
							result = properties.SummaryProperties.DateCreated.ToString();
						}
						else
						{
							result = string.Empty;
						}
					}
					else if (source == ImportMessages.aut())
					{
						if (properties.SummaryProperties.DateLastPrinted != null)
						{
							result = properties.SummaryProperties.DateLastPrinted.ToString();
						}
						else
						{
							result = string.Empty;
						}
					}
					else if (source == ImportMessages.auu())
					{
						if (properties.SummaryProperties.DateLastSaved != null)
						{
							result = properties.SummaryProperties.DateLastSaved.ToString();
						}
						else
						{
							result = string.Empty;
						}
					}
					else if (source == ImportMessages.avb())
					{
						result = properties.SummaryProperties.HiddenSlideCount.ToString();
					}
					else if (source == ImportMessages.avc())
					{
						result = properties.SummaryProperties.LastSavedBy;
					}
					else if (source == ImportMessages.avd())
					{
						result = properties.SummaryProperties.LineCount.ToString();
					}
					else if (source == ImportMessages.ave())
					{
						result = properties.SummaryProperties.MultimediaClipCount.ToString();
					}
					else if (source == ImportMessages.avf())
					{
						result = properties.SummaryProperties.NoteCount.ToString();
					}
					else if (source == ImportMessages.avg())
					{
						result = properties.SummaryProperties.PageCount.ToString();
					}
					else if (source == ImportMessages.avh())
					{
						result = properties.SummaryProperties.ParagraphCount.ToString();
					}
					else if (source == ImportMessages.avi())
					{
						result = properties.SummaryProperties.PresentationFormat;
					}
					else if (source == ImportMessages.auv())
					{
						result = properties.SummaryProperties.RevisionNumber;
					}
					else if (source == ImportMessages.avj())
					{
						result = properties.SummaryProperties.SharedDocument.ToString();
					}
					else if (source == ImportMessages.avk())
					{
						result = properties.SummaryProperties.SlideCount.ToString();
					}
					else if (source == ImportMessages.avl())
					{
						result = properties.SummaryProperties.Template;
					}
					else if (source == ImportMessages.avm())
					{
						if (properties.SummaryProperties.Thumbnail != null)
						{
							result = properties.SummaryProperties.Thumbnail.ToString();
						}
						else
						{
							result = string.Empty;
						}
					}
					else if (source == ImportMessages.avn())
					{
						result = properties.SummaryProperties.TotalEditTime.ToString();
					}
					else if (source == ImportMessages.auw())
					{
						result = properties.SummaryProperties.Version;
					}
					else if (source == ImportMessages.avo())
					{
						result = properties.SummaryProperties.WordCount.ToString();
					}
					else
					{
						result = String.Empty;
					}
				}

			}
			catch (System.Exception ex)
			{
				message = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cfq(), ex.Message);
			}
			// Guarantees callers never receive null, even when a summary text property was null or
			// an exception interrupted the read.
			if (result == null)
			{
				result = string.Empty;
			}
			return result;
		}

		/// <summary>
		/// Finds the content type in the item's list whose __ne4a280d20f0fb19bff4121a7 value equals
		/// fieldName, trimmed and compared case-insensitively with the invariant culture. On a
		/// match it writes the type to contentType and stages the field values. The return is empty
		/// on success, otherwise an error text.
		/// </summary>
		private string ResolveFieldByName(CallbackContracts.DocumentItem item, string fieldName, ContentModel.CacheKey sourceField, ContentModel.CacheKey targetField, ref ContentModel.ContentTypeId contentType)
		{
			string result = String.Empty;
			string resolvedValue = string.Empty;
			ContentModel.FileIdentity identity = null;
			CallbackContracts.DocumentItem currentItem = null;
			String name = String.Empty;
			ContentModel.CacheKey currentSourceField = null;
			ContentModel.CacheKey currentTargetField = null;
			try
			{
				currentItem = item;
				name = fieldName;
				currentSourceField = sourceField;
				currentTargetField = targetField;
				// Both type tests are exact. An item that is exactly neither ContentFile nor
				// ContentItem skips both loops and can only end with the cfn() message.
				if (typeof(ContentModel.ContentFile).Equals(currentItem.GetType()))
				{
					ContentModel.ContentFile file = null;
					file = currentItem as ContentModel.ContentFile;
					identity = ((ContentModel.ContentFile)currentItem).GetList();
					foreach (ContentModel.ContentTypeId candidate in identity.GetContentTypes())
					{
						if (String.Compare(candidate.__ne4a280d20f0fb19bff4121a7, name.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
						{
							// Files accept only a content type whose Id does not start with bpf().
							// A matching name with that prefix yields the cfl() message instead.
							if (!candidate.Id.StartsWith(ImportMessages.bpf(), StringComparison.InvariantCultureIgnoreCase))
							{
								contentType = candidate;
								currentTargetField.GetCompiledValue(contentType.Id, ref name, ref resolvedValue, false);
								file.StageMetadataValue(currentTargetField.GetInternalName(), resolvedValue);
							}
							else
							{
								result = String.Format(ImportMessages.cfl(), name);
							}
							// Only the first content type with a matching name is examined. A
							// later entry with the same name is never considered.
							break;
						}
					}
				}
				else if (typeof(ContentModel.ContentItem).Equals(currentItem.GetType()))
				{
					ContentModel.ContentItem contentItem = null;
					contentItem = currentItem as ContentModel.ContentItem;
					identity = ((ContentModel.ContentItem)currentItem).GetList();
					foreach (ContentModel.ContentTypeId candidate in identity.GetContentTypes())
					{
						if (String.Compare(candidate.__ne4a280d20f0fb19bff4121a7, name.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
						{
							// List items accept only ids that do start with bpf(), which is the
							// opposite of the file rule.
							if (candidate.Id.StartsWith(ImportMessages.bpf(), StringComparison.InvariantCultureIgnoreCase))
							{
								contentType = candidate;
								// resolvedValue is reused: it is overwritten by the second
								// GetCompiledValue call, and each result is staged right after its
								// own call. name is passed by ref, so it may differ afterwards.
								currentSourceField.GetCompiledValue(contentType.__ne4a280d20f0fb19bff4121a7, ref name, ref resolvedValue, false);
								contentItem.StageMetadataValue(currentSourceField.GetInternalName(), resolvedValue);
								currentTargetField.GetCompiledValue(contentType.Id, ref name, ref resolvedValue, false);
								contentItem.StageMetadataValue(currentTargetField.GetInternalName(), resolvedValue);
							}
							else
							{
								result = String.Format(ImportMessages.cfm(), name);
							}
							break;
						}
					}
				}
				// contentType is ref, so if the caller passed a non-null type and nothing matched,
				// no cfn() message is produced.
				if ((object)contentType == null && String.IsNullOrEmpty(result))
				{
					result = String.Format(ImportMessages.cfn(), name);
				}
			}
			catch (Exception ex)
			{
				result = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cfo(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Maps status text to an approval status. The default is Pending, or Draft when
		/// ignoreDraft is false and the identity's __n1c5b1d8e326d96069b1abf1a() returns true. For
		/// example, with draft handling on, that check true and blank text, the result is Draft and
		/// a message is set.
		/// </summary>
		private Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType ParseApprovalStatus(ContentModel.FileIdentity identity, string statusText, bool ignoreDraft, out string message)
		{
			bool skipDraft = false;
			ContentModel.FileIdentity currentIdentity = null;
			string status = string.Empty;
			Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
			message = string.Empty;
			try
			{
				currentIdentity = identity;
				status = statusText;
				skipDraft = ignoreDraft;
				if (!skipDraft)
				{
					if (currentIdentity.__n1c5b1d8e326d96069b1abf1a())
					{
						approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Draft;
					}
				}
				// The five recognised texts are compared trimmed, case-insensitively, with the
				// invariant culture. Text that matches none of them keeps the default status.
				if (String.Compare(ImportMessages.cfe(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Approved;
				}
				else if (String.Compare(ImportMessages.cff(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Denied;
				}
				else if (String.Compare(ImportMessages.cfg(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
				}
				else if (String.Compare(ImportMessages.cfh(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Draft;
				}
				else if (String.Compare(ImportMessages.cfi(), status.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
				{
					approvalStatus = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Scheduled;
				}
				else
				{
					// The message is formatted with the fallback status value actually returned.
					message = String.Format(ImportMessages.cfj(), approvalStatus);
				}
			}
			catch (System.Exception ex)
			{
				// A null statusText throws on Trim() and is logged here. The status chosen so far,
				// Pending or Draft, is still returned, and message stays empty.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(), ImportMessages.cfk(), ex.Message);
			}
			return approvalStatus;
		}
	}
}
