/*
 * Works out, for one source file, every metadata value the import will apply and the text that
 * explains whatever could not be resolved. It first picks the matching metadata rows according to
 * the filter mode. It then resolves, in a fixed order, the date-filter check value, the content
 * type, the approval status and comments, the values of each column-mapping type, the created and
 * modified dates, the created-by and modified-by users, and the check-in comment. Most stages
 * follow one pattern: read the configured source, end any error text with a separator, try a
 * configured alternate (and, for users, the user and domain mapping files), then set a flag that
 * records whether an unresolved error remains. Results are left in instance fields rather than
 * returned, so later steps of the import read them only after this method has run.
 */
#region NameSpaces
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Globalization;
using BdcFields;
using Evaluation;
using Logging;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing;
using Pelvera.Dockit.Importing.Model;
using Strings = Resources.ResourceStrings;
#endregion

namespace DocumentImport
{
	/// <summary>
	/// Object that contains the Import logic and methods.
	/// </summary>
	public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
	{
		/// <summary>
		/// Fills the per-file fields for sourceFile. sourceFilterPath is the key for the metadata
		/// row lookup and the path whose file, custom and document properties are read. Several
		/// stages read only the first selected row, and an error string that is empty means that
		/// stage succeeded. Later stages build on messages and flags set by earlier ones, for
		/// example strCheckErrorMessage feeding strUserErrorMessage, so the stages must keep their
		/// order.
		/// </summary>
		private void ApplyImportMappings(RemoteDocument sourceFile, string sourceFilterPath)
		{
			// Null means no metadata source was consulted. An empty array means a lookup ran and
			// matched nothing. Later stages read only element 0, and most of them guard with a
			// null-and-length check before doing so.
			DataRow[] dataRows = null;
			// Receives the out text of each ProcessTable call, and that text is merged into
			// strMetadataErrorMessage through CombinePath right after the call.
			string strFilterDataContents = string.Empty;
			// Reused by each stage in turn and reset before the next one starts, so one stage's
			// fallback never changes another stage's flag.
			bool blnAlternateUsed = false;
			// Set to true when any column mapping targets the date-filter column. While it stays
			// false, the direct column read further down may supply the check value instead.
			bool has_error = false;

			// With no filter mode at all, no row is selected, dataRows stays null, and every
			// row-based option below takes its "row missing" path.
			if (strFilterMode != null)
			{
				// Column filtering looks the file up by sourceFilterPath first. It retries with
				// strRelativePath only when the first lookup returns an empty array, not when it
				// returns null.
				if (strFilterMode == Strings.FilterByColumnStrings())
				{
					if (ConnectedSourceTable != null)
					{
						dataRows = FindMetadataRows(sourceFilterPath);
						if (dataRows != null && dataRows.Length == 0)
						{
							dataRows = FindMetadataRows(strRelativePath);
						}
					}
				}
				else if (strFilterMode == Strings.FilterByFilePath())
				{
					if (ConnectedSourceTable != null)
					{
						// For the current batch file, the first row of the connected table is used
						// as is, without any lookup by path.
						if (IsBatchFileCurrent)
						{
							dataRows = new DataRow[1];
							dataRows[0] = ConnectedSourceTable.Rows[0];
						}
						else
						{
							// Same two-step lookup as column filtering: the filter path first,
							// then the relative path when nothing matched.
							dataRows = FindMetadataRows(sourceFilterPath);
							if (dataRows.Length == 0)
							{
								dataRows = FindMetadataRows(strRelativePath);
							}
						}
					}
				}
				else if (strFilterMode == Strings.FilterByMetaInfoFile())
				{
					// In meta-info file mode, the first row of the connected table is taken as the
					// file's metadata row, with no path matching.
					dataRows = new DataRow[1];
					dataRows[0] = ConnectedSourceTable.Rows[0];
				}
			}

			// Fallback name for the date-filter column. It is replaced by the registry's
			// configured source column whenever a date filter is registered.
			string strDataType = Strings.DefaultModifiedDateColumn();
			// Any exception in the date-filter resolution, such as a missing row or column, is
			// logged under DateFilterError and then the method continues. strFilterCheckValue
			// keeps whatever value it had before.
			try
			{
				if (ColumnRegistry != null && ColumnRegistry.DateFilter != null)
				{
					strDataType = ColumnRegistry.DateFilter.SourceColumn;
					// With the list source option, the value is read straight from the same-named
					// column of the first row, but only when the table has that column.
					if (AppConfig2.DateFormats.SourceOption == SourceTypes.SourceOptions.List)
					{
						if (ConnectedSourceTable.Columns.Contains(strDataType))
						{
							strFilterCheckValue = dataRows[0][strDataType].ToString();
						}
					}
					else
					{
						// Every mapping is checked, and the loop never breaks. If several mappings
						// target the date-filter column, the last one processed sets
						// strFilterCheckValue.
						foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
						{
							if (string.Equals(mc.Destination, strDataType, StringComparison.InvariantCultureIgnoreCase))
							{
								has_error = true;
								// The mapping type decides what Source means. For Column it is a
								// column name in the first row, for Literal it is the value
								// itself, and for AppendPrepend the value is built by
								// ProcessTable. Any other type treats it as a property name read
								// from the file.
								if (string.Equals(mc.type, Strings.MappingTypeColumn(), StringComparison.InvariantCultureIgnoreCase))
								{
									strFilterCheckValue = dataRows[0][mc.Source].ToString();
								}
								else if (string.Equals(mc.type, Strings.MappingTypeLiteral(), StringComparison.InvariantCultureIgnoreCase))
								{
									strFilterCheckValue = mc.Source;
								}
								else if (string.Equals(mc.type, Strings.MappingTypeAppendPrepend(), StringComparison.InvariantCultureIgnoreCase))
								{
									DataRow dr = null;
									string tempValue = string.Empty;
									if (dataRows != null && dataRows.Length != 0)
									{
										dr = dataRows[0];
									}
									// The row may be null here, when no metadata row was selected.
									// The out text is folded into strMetadataErrorMessage.
									tempValue = ProcessTable(strDataType, dr, sourceFilterPath, false, out strFilterDataContents);
									strMetadataErrorMessage = CombinePath(strMetadataErrorMessage, strFilterDataContents);
									strFilterCheckValue = tempValue;
								}
								else
								{
									// This inner try keeps a failed property read from reaching
									// the outer catch. The failure is logged under
									// DateFilterValueError and the remaining mappings are still
									// checked.
									try
									{
										strFilterCheckValue = ReadDocumentProperty(mc.Source, Strings.FilePathValueType(), null, sourceFilterPath);
									}
									catch (Exception ex)
									{
										LogManager.GetLogWriter().WriteToLog(Strings.LogCategory(), Strings.DateFilterValueError(), ex.Message);
									}
								}
							}
						}

						// Fallback used only when no mapping targeted the column and the
						// configuration imports all metadata columns. The first row's same-named
						// column then supplies the value.
						if (!has_error && AppConfig2.DateFormats.MetadataColumnsOption == MetadataOptions.ImportAll && ConnectedSourceTable.Columns.Contains(strDataType))
						{
							strFilterCheckValue = dataRows[0][strDataType].ToString();
						}
					}
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Strings.LogCategory(), Strings.DateFilterError(), ex.Message);
			}

			// Content type stage. For most options the result of ResolveFileItem is stored in
			// strErrorMessage, where empty means the name resolved. Default and the failure
			// fallbacks assign strContentTypeName directly instead.
			if (ImportSettings != null)
			{
				switch (ImportSettings.MetadataSettings.FileContentTypeOption)
				{
					case ContentTypeOptions.Default:
						// Takes the first configured default content type. strErrorMessage is not
						// touched in this case, so it keeps its earlier value.
						if (AppConfig.DefaultContentTypes != null && AppConfig.DefaultContentTypes.Count > 0)
						{
							strContentTypeName = AppConfig.DefaultContentTypes[0];
						}
						break;

					// The configured name is resolved as is, and any resolution error becomes the
					// stage's error text.
					case ContentTypeOptions.Specify:
						string temp = ImportSettings.MetadataSettings.FileContentType;
						strErrorMessage = ResolveFileItem(sourceFile, temp);
						break;

					// The content-type value is built by ProcessTable from the first row, or from
					// null when there is no row. The result is then resolved like a specified
					// name.
					case ContentTypeOptions.AppendPrepend:
						DataRow dr1 = null;
						string Appendvalue = string.Empty;
						if (dataRows != null && dataRows.Length != 0)
						{
							dr1 = dataRows[0];
						}
						Appendvalue = ProcessTable(Strings.ContentTypeField(), dr1, sourceFilterPath, false, out strFilterDataContents);
						strMetadataErrorMessage = CombinePath(strMetadataErrorMessage, strFilterDataContents);
						strErrorMessage = ResolveFileItem(sourceFile, Appendvalue);
						break;

					// Here FileContentType holds a column name. When no row was selected, the
					// default content type is still applied, but the error text is also set so
					// that the alternate logic below runs.
					case ContentTypeOptions.Column:
						if (dataRows != null && dataRows.Length != 0)
						{
							if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileContentType))
							{
								strErrorMessage = ResolveFileItem(sourceFile, dataRows[0][ImportSettings.MetadataSettings.FileContentType].ToString());
							}
							else
							{
								strErrorMessage = Strings.ColumnNotFound() + ImportSettings.MetadataSettings.FileContentType + Strings.ColumnNotFoundSuffix();
							}
						}
						else if (AppConfig.DefaultContentTypes != null && AppConfig.DefaultContentTypes.Count > 0)
						{
							strContentTypeName = AppConfig.DefaultContentTypes[0];
							strErrorMessage = Strings.ContentTypeRowMissing();
						}
						else
						{
							strContentTypeName = null;
							strErrorMessage = Strings.ContentTypeRowMissing();
						}
						break;

					// Here FileContentType names a custom file property. In meta-info file mode
					// the property is not read, and the unavailable message becomes the error.
					case ContentTypeOptions.FileProperties:
						string strContentTypeValue = "";
						if (strFilterMode != Strings.FilterByMetaInfoFile())
						{
							strErrorMessage = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileContentType, ref strContentTypeValue);
						}
						else
						{
							strErrorMessage = Strings.ContentTypePropertyUnavailable();
						}
						// Only a value that was read without error is resolved. A failed read
						// falls back to the first default content type, or to null when there is
						// none.
						if (strErrorMessage == string.Empty)
						{
							strErrorMessage = ResolveFileItem(sourceFile, strContentTypeValue);
						}
						else if (AppConfig.DefaultContentTypes != null && AppConfig.DefaultContentTypes.Count > 0)
						{
							strContentTypeName = AppConfig.DefaultContentTypes[0];
						}
						else
						{
							strContentTypeName = null;
						}
						break;
				}

				// Makes sure a non-empty error ends with ErrorSeparator, checked after trimming.
				// For example, "X" becomes "X" plus the separator, while text that already ends
				// with the separator is left as is.
				if (!string.IsNullOrEmpty(strErrorMessage) && !strErrorMessage.Trim().EndsWith(Strings.ErrorSeparator()))
				{
					strErrorMessage += Strings.ErrorSeparator();
				}
				// The alternate is skipped when it equals the NoAlternateValue marker, compared
				// case-insensitively. Otherwise its own resolution error is appended, and an empty
				// result means it succeeded, which adds the AlternateValueUsed note.
				if (strErrorMessage != string.Empty)
				{
					if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileContentType, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
					{
						string strAlternateContentTypeError = ResolveFileItem(sourceFile, ImportSettings.MetadataSettings.AlternateFileContentType);
						strErrorMessage += strAlternateContentTypeError;
						if (string.IsNullOrEmpty(strAlternateContentTypeError))
						{
							blnAlternateUsed = true;
							strErrorMessage = strErrorMessage + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileContentType + Strings.MessageSuffix();
						}
					}
					else
					{
						// With no alternate configured, the error is closed with ErrorTerminator.
						strErrorMessage += Strings.ErrorTerminator();
					}
				}
				// blnCheckAttribute ends up true only when error text remains and the alternate
				// did not succeed. A successful alternate still leaves the explanatory text in
				// strErrorMessage.
				if (blnAlternateUsed)
				{
					blnCheckAttribute = false;
				}
				else
				{
					blnCheckAttribute = strErrorMessage != string.Empty;
				}
			}

			// Approval stage. BuildApprovalStatusMetadata runs first. A non-empty result skips the
			// whole block below, leaves blnApproverComment unchanged, and stays in
			// strContentApprovalStatusName.
			strContentApprovalStatusName = "";
			blnAlternateUsed = false;
			if (ImportSettings != null)
			{
				strContentApprovalStatusName = BuildApprovalStatusMetadata(true);
			}
			if (strContentApprovalStatusName == "" && ImportSettings != null)
			{
				// Throughout this block, strContentApprovalStatusName carries error text, and
				// empty means success. The outcomes of SetApprovalStatus and ReadCustomProperty
				// are stored there on that basis.
				switch (ImportSettings.MetadataSettings.FileContentApprovalStatus)
				{
					// SKIP records a pending status with no comments and no error.
					case ContentApprovalStatusOptions.SKIP:
						strContentApprovalStatusName = "";
						SPContentApprovalStatus = DocKITListManagement12.SPContentApprovalStatusType.Pending;
						SPStatusComments = "";
						break;

					// FileContentApprovalStatusColumnName names a column of the first row. Its
					// text is converted by SetApprovalStatus, and a missing column or row becomes
					// error text instead.
					case ContentApprovalStatusOptions.Column:
						if (dataRows != null && dataRows.Length != 0)
						{
							if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileContentApprovalStatusColumnName))
							{
								strContentApprovalStatusName = SetApprovalStatus(dataRows[0][ImportSettings.MetadataSettings.FileContentApprovalStatusColumnName].ToString(), false);
							}
							else
							{
								strContentApprovalStatusName = Strings.ColumnNotFound() + ImportSettings.MetadataSettings.FileContentApprovalStatusColumnName + Strings.ColumnNotFoundSuffix();
							}
						}
						else
						{
							strContentApprovalStatusName = Strings.ApprovalStatusRowMissing();
						}
						break;

					// The status property is read into temp4, and the comment property is read
					// straight into SPStatusComments. The comment read's own error text is
					// discarded. The status is converted only when its read produced no error.
					case ContentApprovalStatusOptions.FileProperties:
						string temp4 = string.Empty;
						strContentApprovalStatusName = string.Empty;
						strContentApprovalStatusName = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileContentApprovalStatusColumnName, ref temp4);
						ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileContentApprovalStatusComment, ref SPStatusComments);
						if (strContentApprovalStatusName == string.Empty)
						{
							strContentApprovalStatusName = SetApprovalStatus(temp4, true);
						}
						break;

					// Any other option value is itself the status to apply.
					default:
						strContentApprovalStatusName = "";
						SPContentApprovalStatus = ImportSettings.MetadataSettings.FileContentApprovalStatus;
						break;
				}

				// Approver comments are handled only when the status stage is not SKIP. Options
				// other than Column and AppendPrepend leave SPStatusComments unchanged, for
				// example with the comment already read from file properties above.
				if (ImportSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.SKIP)
				{
					switch (ImportSettings.MetadataSettings.FileApproverCommentsOption)
					{
						// For a missing column or row, the error text itself is stored as the
						// comment, not as an approval error.
						case ApproverCommentOptions.Column:
							if (dataRows != null && dataRows.Length != 0)
							{
								if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileContentApprovalStatusComment))
								{
									SPStatusComments = dataRows[0][ImportSettings.MetadataSettings.FileContentApprovalStatusComment].ToString();
								}
								else
								{
									SPStatusComments = Strings.ColumnNotFound() + ImportSettings.MetadataSettings.FileContentApprovalStatusComment + Strings.ColumnNotFoundSuffix();
								}
							}
							else
							{
								SPStatusComments = Strings.ApproverCommentRowMissing();
							}
							break;

						case ApproverCommentOptions.AppendPrepend:
							SPStatusComments = ExpandNameTemplate(ImportSettings.MetadataSettings.FileContentApprovalStatusComment, false);
							break;
					}
				}
				// Same separator normalisation as the content type stage. A whitespace-only value
				// gets no separator, but it still counts as non-empty on the next check.
				if (!string.IsNullOrEmpty(strContentApprovalStatusName.Trim()) && !strContentApprovalStatusName.Trim().EndsWith(Strings.ErrorSeparator()))
				{
					strContentApprovalStatusName += Strings.ErrorSeparator();
				}
				if (strContentApprovalStatusName != string.Empty)
				{
					// The alternate's SetApprovalStatus result replaces the earlier error text.
					// When that result is empty, only the AlternateValueUsed note remains. When it
					// is not empty, the alternate's error is what is kept.
					if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileContentApprovalStatus, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
					{
						strContentApprovalStatusName = SetApprovalStatus(ImportSettings.MetadataSettings.AlternateFileContentApprovalStatus, false);
						if (string.IsNullOrEmpty(strContentApprovalStatusName))
						{
							strContentApprovalStatusName = strContentApprovalStatusName + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileContentApprovalStatus + Strings.MessageSuffix();
							blnAlternateUsed = true;
						}
					}
					else
					{
						strContentApprovalStatusName += Strings.ErrorTerminator();
					}
				}
				// blnApproverComment is set only when the ApproverCheck setting is on, error text
				// remains, and no alternate was used.
				if (blnAlternateUsed)
				{
					blnApproverComment = false;
				}
				else
				{
					blnApproverComment = AppConfig.ApproverCheck && strContentApprovalStatusName != string.Empty;
				}
			}

			// With a row, it is kept in drMetadataRow and its items are copied. BuildMappedValues
			// then assigns strMetadataErrorMessage, which replaces any text that the ProcessTable
			// calls above had combined into it.
			if (dataRows != null && dataRows.Length != 0)
			{
				blnFileExclusionProperties = true;
				blnIsFilterColumnPresent = true;
				drMetadataRow = dataRows[0];
				CopyRowItems(drMetadataRow);
				strMetadataErrorMessage = BuildMappedValues(sourceFile, drMetadataRow, out core_import_paeams);
				// blnClientValidFile is true whenever mapped-value text was produced. The builders
				// below only ever turn it on, never off.
				blnClientValidFile = strMetadataErrorMessage != string.Empty;
			}
			else if (ConnectedSourceTable != null)
			{
				blnFileExclusionProperties = false;
				blnClientValidFile = true;
				blnIsFilterColumnPresent = false;
			}

			// Each of the following scans stops at the first mapping of its type. Only a type that
			// is present triggers its builder, whose text is appended to strMetadataErrorMessage
			// and whose warning may set core_import_paeams.
			bool clientLiteralPresent = false;
			bool clientLiteralWarning = false;
			if (ImportSettings != null)
			{
				foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
				{
					if (string.Equals(mc.type, Strings.MappingTypeLiteral(), StringComparison.InvariantCultureIgnoreCase))
					{
						clientLiteralPresent = true;
						break;
					}
				}
			}

			if (clientLiteralPresent)
			{
				string literalValues = null;
				// Entries are joined with ErrorEntryDelimiter unless the message is empty or
				// already ends with ErrorEntryEnd. For example, "A" followed by "B" gives "A", the
				// delimiter, then "B".
				if (strMetadataErrorMessage != string.Empty && !strMetadataErrorMessage.EndsWith(Strings.ErrorEntryEnd()))
				{
					strMetadataErrorMessage += Strings.ErrorEntryDelimiter();
				}
				literalValues = BuildSourceValues(sourceFile, out clientLiteralWarning);
				// This acts as a one-way OR: true stays true, and false takes the builder's
				// warning. For example, false with a warning of true gives true, and true with
				// false stays true.
				core_import_paeams = core_import_paeams ? true : clientLiteralWarning;
				strMetadataErrorMessage += literalValues;
				// blnClientValidFile is sticky in the same way, and the builder's text turns it
				// on.
				blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
			}

			bool SPAppendPrepends = false;
			bool SPAppendPrependWarning = false;
			if (ImportSettings != null)
			{
				foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
				{
					if (string.Equals(mc.type, Strings.MappingTypeAppendPrepend(), StringComparison.InvariantCultureIgnoreCase))
					{
						SPAppendPrepends = true;
						break;
					}
				}
			}

			// The append/prepend builder receives the first row, or null when there is none.
			// Unlike the other builders, no entry delimiter is inserted before its text.
			if (SPAppendPrepends)
			{
				DataRow drAppendPrepend = null;
				if (dataRows != null && dataRows.Length != 0)
				{
					drAppendPrepend = dataRows[0];
				}
				string checkValue = null;
				checkValue = BuildParameterizedValues(sourceFile, drAppendPrepend, out SPAppendPrependWarning, sourceFilterPath);
				core_import_paeams = core_import_paeams ? true : SPAppendPrependWarning;
				strMetadataErrorMessage += checkValue;
				blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
			}

			bool CBSOURCECOLUMNExists = false;
			bool CBSOURCECOLUMNWarning = false;
			if (ImportSettings != null)
			{
				foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
				{
					if (string.Equals(mc.type, Strings.MappingTypeSourceColumn(), StringComparison.InvariantCultureIgnoreCase))
					{
						CBSOURCECOLUMNExists = true;
						break;
					}
				}
			}

			// Source-column values come from the file itself. In meta-info file mode, the fixed
			// FileSystemValuesUnavailable text is appended instead, and core_import_paeams is left
			// unchanged.
			if (CBSOURCECOLUMNExists)
			{
				string checkValue1 = string.Empty;
				if (strFilterMode != Strings.FilterByMetaInfoFile())
				{
					if (strMetadataErrorMessage != string.Empty && !strMetadataErrorMessage.EndsWith(Strings.ErrorEntryEnd()))
					{
						strMetadataErrorMessage += Strings.ErrorEntryDelimiter();
					}
					checkValue1 = BuildColumnValues(sourceFile, sourceFilterPath, out CBSOURCECOLUMNWarning);
					core_import_paeams = core_import_paeams ? true : CBSOURCECOLUMNWarning;
					strMetadataErrorMessage += checkValue1;
					blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
				}
				else
				{
					if (strMetadataErrorMessage != string.Empty && !strMetadataErrorMessage.EndsWith(Strings.ErrorEntryEnd()))
					{
						strMetadataErrorMessage += Strings.ErrorEntryDelimiter();
					}
					checkValue1 = Strings.FileSystemValuesUnavailable();
					strMetadataErrorMessage += checkValue1;
					blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
				}
			}

			bool CBHYPERLINKExists = false;
			bool CBHYPERLINKWarning = false;
			if (ImportSettings != null)
			{
				foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
				{
					if (string.Equals(mc.type, Strings.MappingTypeMappedField(), StringComparison.InvariantCultureIgnoreCase))
					{
						CBHYPERLINKExists = true;
						break;
					}
				}
			}

			// The delimiter is added before the mode check, so both branches below start a fresh
			// entry.
			if (CBHYPERLINKExists)
			{
				string checkValue2 = null;
				if (strMetadataErrorMessage != string.Empty && !strMetadataErrorMessage.EndsWith(Strings.ErrorEntryEnd()))
				{
					strMetadataErrorMessage += Strings.ErrorEntryDelimiter();
				}
				if (strFilterMode != Strings.FilterByMetaInfoFile())
				{
					// The mapped-field builder reads from the file at sourceFilterPath. In
					// meta-info file mode, only the MappedFieldsUnavailable text is recorded.
					checkValue2 = BuildMappedFieldValues(sourceFile, sourceFilterPath, out CBHYPERLINKWarning);
					core_import_paeams = core_import_paeams ? true : CBHYPERLINKWarning;
					strMetadataErrorMessage += checkValue2;
					blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
				}
				else
				{
					strMetadataErrorMessage += Strings.MappedFieldsUnavailable();
					blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
				}
			}

			bool CBMANAGEDPROPERTYExists = false;
			if (ImportSettings != null)
			{
				foreach (MappingColumns mc in ImportSettings.ColumnMapping.Columns)
				{
					if (string.Equals(mc.type, Strings.MappingTypeDocumentProperties(), StringComparison.InvariantCultureIgnoreCase))
					{
						CBMANAGEDPROPERTYExists = true;
						break;
					}
				}
			}

			// Text from document-property mappings is collected in checkValue3 and checkValue4 and
			// then joined. Each call overwrites CBMANAGEDPROPERTYWarning, so only the last call's
			// warning reaches core_import_paeams.
			string checkValue3 = null;
			string checkValue4 = null;
			bool CBMANAGEDPROPERTYWarning = false;
			if (CBMANAGEDPROPERTYExists)
			{
				checkValue3 = ExtractPropertyValues(sourceFile, sourceFilterPath, out CBMANAGEDPROPERTYWarning);
				checkValue4 = ReadDocumentProperties(sourceFile, sourceFilterPath, out CBMANAGEDPROPERTYWarning);
				// A result that is not empty is replaced by the result of calling the same reader
				// again with the same arguments.
				if (checkValue3 != string.Empty)
				{
					checkValue3 = ExtractPropertyValues(sourceFile, sourceFilterPath, out CBMANAGEDPROPERTYWarning);
				}
				if (checkValue4 != string.Empty)
				{
					checkValue4 = ReadDocumentProperties(sourceFile, sourceFilterPath, out CBMANAGEDPROPERTYWarning);
				}
				checkValue3 = checkValue3 + checkValue4;
				if (strMetadataErrorMessage != string.Empty && !strMetadataErrorMessage.EndsWith(Strings.ErrorEntryEnd()))
				{
					strMetadataErrorMessage += Strings.ErrorEntryDelimiter();
				}
				strMetadataErrorMessage += checkValue3;
				core_import_paeams = core_import_paeams ? true : CBMANAGEDPROPERTYWarning;
				blnClientValidFile = blnClientValidFile || strMetadataErrorMessage != string.Empty;
			}
			// Summary and extended properties are read for every file, for the pre-mapping
			// extraction, and date columns are set from the current dtCheck values. These values
			// therefore come from before the date section below recomputes them.
			ReadSummaryProperties(sourceFilterPath);
			ReadExtendedProperties(sourceFilterPath);
			SetDateColumns(dtCheckFileCreatedDate, dtCheckFileModifiedDate, dtCheckItemDate, strItemDateColumn, strItemDateValue, false);
			// Closes the metadata message once every builder has appended its text. Later
			// CombinePath calls in the user stage can still add to it after this terminator.
			if (!string.IsNullOrEmpty(strMetadataErrorMessage))
			{
				strMetadataErrorMessage += Strings.ErrorEntryEnd();
			}

			// Date stage. strCheckErrorMessage is reset here. When BuildDatesMetadata returns
			// text, the per-date options are skipped and that text is taken as the date error.
			string strFileDatesErrorMessage = "";
			strCheckErrorMessage = "";
			blnAlternateUsed = false;
			if (ImportSettings != null)
			{
				strFileDatesErrorMessage = BuildDatesMetadata(true);
			}
			if (strFileDatesErrorMessage == "" && ImportSettings != null)
			{
				// Created-date handling. Every option leaves either a date in
				// dtCheckFileCreatedDate or error text, and DateTime.MinValue means no usable
				// date.
				if (ImportSettings.MetadataSettings.ImportFileCreatedDate)
				{
					string strFileCreatedDateValue = "";
					string strErrorFileCreatedDate = "";

					switch (ImportSettings.MetadataSettings.FileCreatedDateOptions)
					{
						case SystemDateUpdateOptions.SKIP:
							dtCheckFileCreatedDate = DateTime.MinValue;
							break;

						// The file-system date is read into a local variable and stored in UTC in
						// dtFileSystemCreatedDate only when the read succeeded.
						// dtCheckFileCreatedDate is not changed by this option.
						case SystemDateUpdateOptions.FileSystem:
							DateTime dtDefaultfileCreatedDate = DateTime.MinValue;
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								strErrorFileCreatedDate = GetFileDate(sourceFilterPath, ImportSettings.MetadataSettings.FileCreatedDate, ref dtDefaultfileCreatedDate);
							}
							else
							{
								strErrorFileCreatedDate = Strings.CreatedDateUnavailable();
							}
							if (strErrorFileCreatedDate == string.Empty)
							{
								dtFileSystemCreatedDate = dtDefaultfileCreatedDate.ToUniversalTime();
							}
							break;

						// When the configured column is missing, the current local time text is
						// parsed as the value, but the not-found error is kept, so the alternate
						// logic still runs.
						case SystemDateUpdateOptions.Column:
							dtCheckFileCreatedDate = DateTime.MinValue;
							if (dataRows != null && dataRows.Length != 0)
							{
								if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileCreatedDate))
								{
									strFileCreatedDateValue = dataRows[0][ImportSettings.MetadataSettings.FileCreatedDate].ToString();
								}
								else
								{
									DateTime resultDatetime = DateTime.Now;
									strFileCreatedDateValue = resultDatetime.ToString();
									strErrorFileCreatedDate = Strings.ColumnNotFound() + ImportSettings.MetadataSettings.FileCreatedDate + Strings.ColumnNotFoundSuffix();
								}

								// The expected format is the date pattern, the separator and the
								// time pattern joined together. If that is blank after trimming,
								// the value is parsed with the current culture. Otherwise it must
								// match exactly under the invariant culture. For example, with
								// dd/MM/yyyy and HH:mm, a value holding only the date fails to
								// parse and is reported.
								string strInputDateFormat = AppConfig2.DateFormats.DatePattern + Strings.Separator() + AppConfig2.DateFormats.TimePattern;
								bool blnDataColumnIsEmpty = strFileCreatedDateValue == null || strFileCreatedDateValue.Trim() == string.Empty;
								if (!blnDataColumnIsEmpty)
								{
									try
									{
										if (strInputDateFormat.Trim() == "")
										{
											dtCheckFileCreatedDate = DateTime.Parse(strFileCreatedDateValue, CultureInfo.CurrentCulture);
										}
										else
										{
											dtCheckFileCreatedDate = DateTime.ParseExact(strFileCreatedDateValue, strInputDateFormat.Trim(), CultureInfo.InvariantCulture);
										}
									}
									catch (Exception ex)
									{
										// The seven-part message holds the prefix, the exception
										// text, a delimiter, the column name, a value label, the
										// raw value and a suffix.
										string[] parameterArray = new string[7];
										parameterArray[0] = Strings.InvalidDatePrefix();
										parameterArray[1] = ex.Message;
										parameterArray[2] = Strings.ValueDelimiter();
										parameterArray[3] = ImportSettings.MetadataSettings.FileCreatedDate;
										parameterArray[4] = Strings.InvalidDateValueLabel();
										parameterArray[5] = strFileCreatedDateValue;
										parameterArray[6] = Strings.InvalidDateSuffix();
										strErrorFileCreatedDate = string.Concat(parameterArray);
										dtCheckFileCreatedDate = DateTime.MinValue;
									}
								}
								else
								{
									// An empty column value is an error, unlike an empty file
									// property, which is silently skipped in the FileProperties
									// case.
									strErrorFileCreatedDate = Strings.CreatedDateColumnEmpty();
								}
							}
							else
							{
								strErrorFileCreatedDate = Strings.CreatedDateRowMissing();
							}
							break;

						// FileCreatedDate holds the literal date text here, parsed with the
						// current culture.
						case SystemDateUpdateOptions.Specify:
							dtCheckFileCreatedDate = DateTime.MinValue;
							try
							{
								dtCheckFileCreatedDate = DateTime.Parse(ImportSettings.MetadataSettings.FileCreatedDate, CultureInfo.CurrentCulture);
							}
							catch (Exception ex)
							{
								dtCheckFileCreatedDate = DateTime.MinValue;
								string[] parameterArray2 = new string[5];
								parameterArray2[0] = Strings.InvalidDatePrefix();
								parameterArray2[1] = ex.Message;
								parameterArray2[2] = Strings.ValueDelimiter();
								parameterArray2[3] = ImportSettings.MetadataSettings.FileCreatedDate;
								parameterArray2[4] = Strings.MessageSuffix();
								strErrorFileCreatedDate = string.Concat(parameterArray2);
							}
							break;

						// FileCreatedDate names a custom property here. When the property reads as
						// empty without an error, no error is recorded and the date stays at
						// MinValue.
						case SystemDateUpdateOptions.FileProperties:
							dtCheckFileCreatedDate = DateTime.MinValue;
							strFileCreatedDateValue = "";
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								strErrorFileCreatedDate = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileCreatedDate, ref strFileCreatedDateValue);
							}
							else
							{
								strErrorFileCreatedDate = Strings.CreatedDatePropertyUnavailable();
							}
							bool blnCreatedPropertyIsEmpty = strFileCreatedDateValue == null || strFileCreatedDateValue.Trim() == string.Empty;
							if (strErrorFileCreatedDate == string.Empty && !blnCreatedPropertyIsEmpty)
							{
								string strPropertyDateFormat = AppConfig2.DateFormats.DatePattern + Strings.Separator() + AppConfig2.DateFormats.TimePattern;
								try
								{
									if (strPropertyDateFormat.Trim() == "")
									{
										dtCheckFileCreatedDate = DateTime.Parse(strFileCreatedDateValue, CultureInfo.CurrentCulture);
									}
									else
									{
										dtCheckFileCreatedDate = DateTime.ParseExact(strFileCreatedDateValue, strPropertyDateFormat.Trim(), CultureInfo.InvariantCulture);
									}
								}
								catch (Exception ex)
								{
									dtCheckFileCreatedDate = DateTime.MinValue;
									string[] parameterArray = new string[7];
									parameterArray[0] = Strings.InvalidDatePrefix();
									parameterArray[1] = ex.Message;
									parameterArray[2] = Strings.ValueDelimiter();
									parameterArray[3] = ImportSettings.MetadataSettings.FileCreatedDate;
									parameterArray[4] = Strings.InvalidDateValueLabel();
									parameterArray[5] = strFileCreatedDateValue;
									parameterArray[6] = Strings.MessageSuffix();
									strErrorFileCreatedDate = string.Concat(parameterArray);
								}
							}
							break;
					}

					if (!string.IsNullOrEmpty(strErrorFileCreatedDate.Trim()) && !strErrorFileCreatedDate.Trim().EndsWith(Strings.ErrorSeparator()))
					{
						strErrorFileCreatedDate += Strings.ErrorSeparator();
					}

					// The alternate date is parsed with the current culture. On a parse failure
					// the error text is replaced by the parse error. Success is judged by a result
					// other than MinValue, so an alternate that parses to MinValue counts as a
					// failure.
					if (strErrorFileCreatedDate != string.Empty)
					{
						if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileCreatedDate, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
						{
							dtCheckFileCreatedDate = DateTime.MinValue;
							try
							{
								dtCheckFileCreatedDate = DateTime.Parse(ImportSettings.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
							}
							catch (Exception ex)
							{
								dtCheckFileCreatedDate = DateTime.MinValue;
								string[] parameterArray3 = new string[5];
								parameterArray3[0] = Strings.InvalidDatePrefix();
								parameterArray3[1] = ex.Message;
								parameterArray3[2] = Strings.ValueDelimiter();
								parameterArray3[3] = ImportSettings.MetadataSettings.AlternateFileCreatedDate;
								parameterArray3[4] = Strings.MessageSuffix();
								strErrorFileCreatedDate = string.Concat(parameterArray3);
							}

							if (dtCheckFileCreatedDate != DateTime.MinValue)
							{
								strErrorFileCreatedDate = strErrorFileCreatedDate + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileCreatedDate + Strings.MessageSuffix();
								blnAlternateUsed = true;
							}
						}
						else
						{
							strErrorFileCreatedDate += Strings.ErrorTerminator();
						}
					}
					// blnCheckFileDates is not reset by this method and only accumulates by OR,
					// except that a successful alternate clears it. So a modified-date alternate
					// that succeeds also clears a true value left by the created date.
					if (blnAlternateUsed)
					{
						blnCheckFileDates = false;
					}
					else
					{
						blnCheckFileDates = blnCheckFileDates || strErrorFileCreatedDate != string.Empty;
					}
					// strCheckErrorMessage collects the created-date error first and the
					// modified-date error second. The user stage then builds on it.
					strCheckErrorMessage = CombinePath(strCheckErrorMessage, strErrorFileCreatedDate);
				}

				if (ImportSettings.MetadataSettings.ImportFileModifiedDate)
				{
					string strFileModifiedDateValue = "";
					string strErrorFileModifiedDate = "";
					blnAlternateUsed = false;
					// The options mirror the created-date handling, with one extra: SystemDate
					// reads the date from the remote list item itself.
					switch (ImportSettings.MetadataSettings.FileModifiedDateOptions)
					{
						case SystemDateUpdateOptions.SKIP:
							dtCheckFileModifiedDate = DateTime.MinValue;
							break;

						case SystemDateUpdateOptions.FileSystem:
							DateTime dtDefaultfileModifiedDate = DateTime.MinValue;
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								strErrorFileModifiedDate = GetFileDate(sourceFilterPath, ImportSettings.MetadataSettings.FileModifiedDate, ref dtDefaultfileModifiedDate);
							}
							else
							{
								strErrorFileModifiedDate = Strings.ModifiedDateUnavailable();
							}
							if (strErrorFileModifiedDate == string.Empty)
							{
								dtFileSystemModifiedDate = dtDefaultfileModifiedDate.ToUniversalTime();
							}
							break;

						case SystemDateUpdateOptions.Column:
							dtCheckFileModifiedDate = DateTime.MinValue;
							if (dataRows != null && dataRows.Length != 0)
							{
								if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileModifiedDate))
								{
									strFileModifiedDateValue = dataRows[0][ImportSettings.MetadataSettings.FileModifiedDate].ToString();
								}
								else
								{
									DateTime resultDatetime = DateTime.Now;
									strFileModifiedDateValue = resultDatetime.ToString();
									strErrorFileModifiedDate = Strings.ColumnNotFound() + ImportSettings.MetadataSettings.FileModifiedDate + Strings.ColumnNotFoundSuffix();
								}

								string strInputDateFormat = AppConfig2.DateFormats.DatePattern + Strings.Separator() + AppConfig2.DateFormats.TimePattern;
								bool blnDataColumnIsEmpty = strFileModifiedDateValue == null || strFileModifiedDateValue.Trim() == string.Empty;
								if (!blnDataColumnIsEmpty)
								{
									try
									{
										if (strInputDateFormat.Trim() == "")
										{
											dtCheckFileModifiedDate = DateTime.Parse(strFileModifiedDateValue, CultureInfo.CurrentCulture);
										}
										else
										{
											dtCheckFileModifiedDate = DateTime.ParseExact(strFileModifiedDateValue, strInputDateFormat.Trim(), CultureInfo.InvariantCulture);
										}
									}
									catch (Exception ex)
									{
										string[] parameterArray = new string[7];
										parameterArray[0] = Strings.InvalidDatePrefix();
										parameterArray[1] = ex.Message;
										parameterArray[2] = Strings.ValueDelimiter();
										parameterArray[3] = ImportSettings.MetadataSettings.FileModifiedDate;
										parameterArray[4] = Strings.InvalidDateValueLabel();
										parameterArray[5] = strFileModifiedDateValue;
										parameterArray[6] = Strings.InvalidDateSuffix();
										strErrorFileModifiedDate = string.Concat(parameterArray);
										dtCheckFileModifiedDate = DateTime.MinValue;
									}
								}
								else
								{
									strErrorFileModifiedDate = Strings.ModifiedDateColumnEmpty();
								}
							}
							else
							{
								strErrorFileModifiedDate = Strings.ModifiedDateRowMissing();
							}
							break;

						// Unlike the created date, nothing is cleared before parsing here, so
						// MinValue is set only when the specified text fails to parse.
						case SystemDateUpdateOptions.Specify:
							try
							{
								dtCheckFileModifiedDate = DateTime.Parse(ImportSettings.MetadataSettings.FileModifiedDate, CultureInfo.CurrentCulture);
							}
							catch (Exception ex)
							{
								dtCheckFileModifiedDate = DateTime.MinValue;
								string[] parameterArray3 = new string[5];
								parameterArray3[0] = Strings.InvalidDatePrefix();
								parameterArray3[1] = ex.Message;
								parameterArray3[2] = Strings.ValueDelimiter();
								parameterArray3[3] = ImportSettings.MetadataSettings.FileModifiedDate;
								parameterArray3[4] = Strings.MessageSuffix();
								strErrorFileModifiedDate = string.Concat(parameterArray3);
							}
							break;

						case SystemDateUpdateOptions.FileProperties:
							dtCheckFileModifiedDate = DateTime.MinValue;
							strFileModifiedDateValue = "";
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								strErrorFileModifiedDate = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileModifiedDate, ref strFileModifiedDateValue);
							}
							else
							{
								strErrorFileModifiedDate = Strings.ModifiedDatePropertyUnavailable();
							}
							bool blnModifiedPropertyIsEmpty = strFileModifiedDateValue == null || strFileModifiedDateValue.Trim() == string.Empty;
							if (strErrorFileModifiedDate == string.Empty && !blnModifiedPropertyIsEmpty)
							{
								string strPropertyDateFormat = AppConfig2.DateFormats.DatePattern + Strings.Separator() + AppConfig2.DateFormats.TimePattern;
								try
								{
									if (strPropertyDateFormat.Trim() == "")
									{
										dtCheckFileModifiedDate = DateTime.Parse(strFileModifiedDateValue, CultureInfo.CurrentCulture);
									}
									else
									{
										dtCheckFileModifiedDate = DateTime.ParseExact(strFileModifiedDateValue, strPropertyDateFormat.Trim(), CultureInfo.InvariantCulture);
									}
								}
								catch (Exception ex)
								{
									string[] parameterArray = new string[7];
									parameterArray[0] = Strings.InvalidDatePrefix();
									parameterArray[1] = ex.Message;
									parameterArray[2] = Strings.ValueDelimiter();
									parameterArray[3] = ImportSettings.MetadataSettings.FileModifiedDate;
									parameterArray[4] = Strings.InvalidDateValueLabel();
									parameterArray[5] = strFileModifiedDateValue;
									parameterArray[6] = Strings.MessageSuffix();
									strErrorFileModifiedDate = string.Concat(parameterArray);
									dtCheckFileModifiedDate = DateTime.MinValue;
								}
							}
							break;

						// The list item's modified field is parsed as UTC. When TryParse fails, it
						// leaves MinValue, and the failure is only logged with the file URL. No
						// error text is recorded, so no alternate is tried.
						case SystemDateUpdateOptions.SystemDate:
							string strValueAsSystemDate = "";
							string strModifiedFieldName = null;
							try
							{
								strModifiedFieldName = AppConfig.ModifiedFieldName;
								if (!DateTime.TryParse(sourceFile.GetListItemValue(strModifiedFieldName, Strings.ListItemDateFormat()), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dtCheckFileModifiedDate))
								{
									LogWriter ExceptionLogger = LogManager.GetLogWriter();
									string Category = Strings.LogCategoryImport();
									string BulletCB = Strings.SystemDateParseFailed();
									object[] args = new object[2];
									args[0] = Strings.FileLabel();
									args[1] = sourceFile.FullUrl;
									ExceptionLogger.WriteToLog(Category, BulletCB, args);
								}
								else
								{
									// A successfully parsed system date is also used as the
									// file-system modified date.
									dtFileSystemModifiedDate = dtCheckFileModifiedDate;
								}
							}
							catch (Exception ex)
							{
								string[] parameterArray3 = new string[5];
								parameterArray3[0] = Strings.InvalidDatePrefix();
								parameterArray3[1] = ex.Message;
								parameterArray3[2] = Strings.ValueDelimiter();
								parameterArray3[3] = strValueAsSystemDate;
								parameterArray3[4] = Strings.InvalidDateSuffix();
								strErrorFileModifiedDate = string.Concat(parameterArray3);
								dtCheckFileModifiedDate = DateTime.MinValue;
							}
							break;
					}

					if (!string.IsNullOrEmpty(strErrorFileModifiedDate.Trim()) && !strErrorFileModifiedDate.Trim().EndsWith(Strings.ErrorSeparator()))
					{
						strErrorFileModifiedDate += Strings.ErrorSeparator();
					}

					if (strErrorFileModifiedDate != string.Empty)
					{
						if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileModifiedDate, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
						{
							dtCheckFileModifiedDate = DateTime.MinValue;
							try
							{
								dtCheckFileModifiedDate = DateTime.Parse(ImportSettings.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
							}
							catch (Exception ex)
							{
								dtCheckFileModifiedDate = DateTime.MinValue;
								string[] parameterArray3 = new string[5];
								parameterArray3[0] = Strings.InvalidDatePrefix();
								parameterArray3[1] = ex.Message;
								parameterArray3[2] = Strings.ValueDelimiter();
								parameterArray3[3] = ImportSettings.MetadataSettings.AlternateFileModifiedDate;
								parameterArray3[4] = Strings.MessageSuffix();
								strErrorFileModifiedDate = string.Concat(parameterArray3);
							}

							if (dtCheckFileModifiedDate != DateTime.MinValue)
							{
								strErrorFileModifiedDate = strErrorFileModifiedDate + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileModifiedDate + Strings.MessageSuffix();
								blnAlternateUsed = true;
							}
						}
						else
						{
							strErrorFileModifiedDate += Strings.ErrorTerminator();
						}
					}
					if (blnAlternateUsed)
					{
						blnCheckFileDates = false;
					}
					else
					{
						blnCheckFileDates = blnCheckFileDates || strErrorFileModifiedDate != string.Empty;
					}
					strCheckErrorMessage = CombinePath(strCheckErrorMessage, strErrorFileModifiedDate);
				}
			}
			else
			{
				// The text from BuildDatesMetadata is taken as the date error, which turns
				// blnCheckFileDates on.
				blnCheckFileDates = blnCheckFileDates || strFileDatesErrorMessage != string.Empty;
				strCheckErrorMessage = CombinePath(strCheckErrorMessage, strFileDatesErrorMessage);
			}

			// User stage. When BuildAuthorMetadata returns text, it replaces the per-user options
			// and is combined after the date errors.
			string strCreatedByErrorMessage = "";
			strUserErrorMessage = "";
			string strMappedCreatedByValue = "";
			blnAlternateUsed = false;
			if (ImportSettings != null)
			{
				strCreatedByErrorMessage = BuildAuthorMetadata(true);
			}
			if (strCreatedByErrorMessage == "" && ImportSettings != null)
			{
				if (ImportSettings.MetadataSettings.ImportFileCreatedBy)
				{
					// tempUserError is empty when the user resolved. ResolveUser returns error
					// text and outputs the UPN into strCreatedByUPNValue.
					string tempUserError = "";
					switch (ImportSettings.MetadataSettings.FileCreatedByOptions)
					{
						case SystemUserUpdateOptions.SKIP:
							strCreatedByValue = "";
							break;

						case SystemUserUpdateOptions.Specify:
							strCreatedByValue = ImportSettings.MetadataSettings.FileCreatedBy;
							tempUserError = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
							break;

						// The created-by value is built by ProcessTable from the first row, or
						// from null. Its out text is combined into the metadata message, which is
						// already closed at this point.
						case SystemUserUpdateOptions.AppendPrepend:
							DataRow drFileCreatedByMappingRow = null;
							if (dataRows != null && dataRows.Length != 0)
							{
								drFileCreatedByMappingRow = dataRows[0];
							}
							strCreatedByValue = ProcessTable(Strings.CreatedByField(), drFileCreatedByMappingRow, sourceFilterPath, false, out strFilterDataContents);
							strMetadataErrorMessage = CombinePath(strMetadataErrorMessage, strFilterDataContents);
							tempUserError = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
							break;

						case SystemUserUpdateOptions.Column:
							if (dataRows != null && dataRows.Length != 0)
							{
								if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileCreatedBy))
								{
									strCreatedByValue = dataRows[0][ImportSettings.MetadataSettings.FileCreatedBy].ToString();
									tempUserError = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
								}
								else
								{
									tempUserError = Strings.CreatedByColumnNotFound() + ImportSettings.MetadataSettings.FileCreatedBy + Strings.ColumnNotFoundSuffix();
								}
							}
							else
							{
								tempUserError = Strings.CreatedByRowMissing();
							}
							break;

						case SystemUserUpdateOptions.FileProperties:
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								tempUserError = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileCreatedBy, ref strCreatedByValue);
							}
							else
							{
								tempUserError = Strings.CreatedByPropertyUnavailable();
							}
							// An empty property value with no read error is never resolved, and no
							// error is recorded for it.
							if (tempUserError == string.Empty && strCreatedByValue != string.Empty)
							{
								tempUserError = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
							}
							break;

						case SystemUserUpdateOptions.DocumentProperties:
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								tempUserError = ReadOfficeDocumentProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileCreatedBy, ref strCreatedByValue);
							}
							else
							{
								tempUserError = Strings.CreatedByPropertyUnavailable();
							}
							if (tempUserError == string.Empty && strCreatedByValue != string.Empty)
							{
								tempUserError = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
							}
							break;
					}

					// The value as first read is kept here, because the fallbacks below replace
					// strCreatedByValue while the mapping-file lookups still need the original as
					// their key.
					strMappedCreatedByValue = strCreatedByValue;
					if (!string.IsNullOrEmpty(tempUserError.Trim()) && !tempUserError.Trim().EndsWith(Strings.ErrorSeparator()))
					{
						tempUserError += Strings.ErrorSeparator();
					}
					if (tempUserError != string.Empty)
					{
						string temp = "";
						// The configured alternate is tried only for the Mapping and Specify
						// types. For any other type, the code goes straight to the mapping files.
						if (ImportSettings.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.Mapping || ImportSettings.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.Specify)
						{
							if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileCreatedBy, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
							{
								strCreatedByValue = ImportSettings.MetadataSettings.AlternateFileCreatedBy;
								temp += AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
								if (string.IsNullOrEmpty(temp))
								{
									tempUserError = tempUserError + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileCreatedBy + Strings.MessageSuffix();
									blnAlternateUsed = true;
								}
								else
								{
									// A failed alternate adds its own resolution error after a
									// Separator, and the mapping files are then tried.
									tempUserError = tempUserError + Strings.Separator() + temp;
								}
							}
							else
							{
								tempUserError += Strings.ErrorTerminator();
							}
						}

						// In the user mapping file, the first entry whose Source matches the
						// original value, case-insensitively, gives the replacement. With no
						// match, strCreatedByValue becomes empty and nothing is resolved.
						if (!string.IsNullOrEmpty(tempUserError) && !blnAlternateUsed)
						{
							temp = "";
							permissionSettings = PermissionsMappingSettings.RetrievePermissionsMapping(AppConfig2.NtfsOptions.UserMappingFile, true, false);
							if (permissionSettings != null && !string.IsNullOrEmpty(strMappedCreatedByValue))
							{
								List<MappingUsers> mappingUsers2 = permissionSettings.PermissionsMapping.UsersList;
								string Destination2 = string.Empty;
								foreach (MappingUsers arg in mappingUsers2)
								{
									if (string.Equals(arg.Source, strMappedCreatedByValue, StringComparison.InvariantCultureIgnoreCase))
									{
										Destination2 = arg.Destination;
										break;
									}
								}
								strCreatedByValue = Destination2;
								if (!string.IsNullOrEmpty(strCreatedByValue))
								{
									temp = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
									if (string.IsNullOrEmpty(temp))
									{
										tempUserError = tempUserError + Strings.UserMappingUsed() + AppConfig2.NtfsOptions.UserMappingFile + Strings.MessageSuffix();
										blnAlternateUsed = true;
									}
									else
									{
										tempUserError = tempUserError + Strings.UserErrorSeparator() + temp;
									}
								}
							}
						}

						// The domain mapping file is the last fallback. The original value is
						// split into a domain part and a user part, and each entry's Source is a
						// comma-separated list of domain names.
						if (!string.IsNullOrEmpty(tempUserError) && !blnAlternateUsed)
						{
							temp = "";
							permissionSettings = PermissionsMappingSettings.RetrievePermissionsMapping(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
							if (permissionSettings != null && !string.IsNullOrEmpty(strMappedCreatedByValue))
							{
								List<MappingDomains> mappingDomains2 = permissionSettings.PermissionsMapping.DomainsList;
								string Destination3 = string.Empty;
								new DomainContext();
								string strDomainName = DomainHelper.GetDomainName(strMappedCreatedByValue);
								string tmpstring2 = DomainHelper.GetUserName(strMappedCreatedByValue);
								foreach (MappingDomains arg in mappingDomains2)
								{
									string text = arg.Source;
									char[] separator = new char[1];
									separator[0] = ',';
									string[] array = text.Split(separator);
									foreach (string str in array)
									{
										// A Destination containing a dot is used as a UPN suffix,
										// and any other Destination as a domain prefix. For
										// example, a user jdoe with Destination example.com gives
										// jdoe, UpnSeparator, example.com. The break leaves only
										// the inner loop, so a later matching entry overwrites an
										// earlier one.
										if (string.Equals(str.Trim(), strDomainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
										{
											if (arg.Destination.Contains('.'))
											{
												Destination3 = tmpstring2 + Strings.UpnSeparator() + arg.Destination;
												break;
											}
											Destination3 = arg.Destination + Strings.DomainSeparator() + tmpstring2;
											break;
										}
									}
								}
								strCreatedByValue = Destination3;
								if (!string.IsNullOrEmpty(strCreatedByValue))
								{
									temp = AppConfig.UserResolver.ResolveUser(strCreatedByValue, out strCreatedByUPNValue);
									if (string.IsNullOrEmpty(temp))
									{
										tempUserError = tempUserError + Strings.DomainMappingUsed() + AppConfig2.NtfsOptions.DomainMappingFile + Strings.MessageSuffix();
										blnAlternateUsed = true;
									}
									else
									{
										tempUserError = tempUserError + Strings.UserErrorSeparator() + temp;
									}
								}
							}
						}
					}

					// A successful fallback clears blnChangeCreatedModifiedBy, and any other error
					// turns it on. The user message starts from the date errors in
					// strCheckErrorMessage.
					if (tempUserError != string.Empty)
					{
						if (blnAlternateUsed)
						{
							blnChangeCreatedModifiedBy = false;
						}
						else
						{
							blnChangeCreatedModifiedBy = blnChangeCreatedModifiedBy || tempUserError != string.Empty;
						}
						strUserErrorMessage = CombinePath(strCheckErrorMessage, tempUserError);
					}
				}

				// Modified-by uses the same chain of options and fallbacks as created-by. Its
				// message is appended to the created-by message when one exists, and to the date
				// errors otherwise.
				if (ImportSettings.MetadataSettings.ImportFileModifiedBy)
				{
					string tempUserError = "";
					blnAlternateUsed = false;
					string strMappedModifiedByValue = "";
					switch (ImportSettings.MetadataSettings.FileModifiedByOptions)
					{
						case SystemUserUpdateOptions.SKIP:
							strModifiedByValue = "";
							break;

						case SystemUserUpdateOptions.Specify:
							strModifiedByValue = ImportSettings.MetadataSettings.FileModifiedBy;
							tempUserError = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
							break;

						case SystemUserUpdateOptions.AppendPrepend:
							DataRow drFileModifiedByMappingRow = null;
							if (dataRows != null && dataRows.Length != 0)
							{
								drFileModifiedByMappingRow = dataRows[0];
							}
							strModifiedByValue = ProcessTable(Strings.ModifiedByField(), drFileModifiedByMappingRow, sourceFilterPath, false, out strFilterDataContents);
							strMetadataErrorMessage = CombinePath(strMetadataErrorMessage, strFilterDataContents);
							tempUserError = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
							break;

						case SystemUserUpdateOptions.Column:
							if (dataRows != null && dataRows.Length != 0)
							{
								if (ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.FileModifiedBy))
								{
									strModifiedByValue = dataRows[0][ImportSettings.MetadataSettings.FileModifiedBy].ToString();
									tempUserError = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
								}
								else
								{
									tempUserError = Strings.ModifiedByColumnNotFound() + ImportSettings.MetadataSettings.FileModifiedBy + Strings.ColumnNotFoundSuffix();
								}
							}
							else
							{
								tempUserError = Strings.ModifiedByRowMissing();
							}
							break;

						case SystemUserUpdateOptions.FileProperties:
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								tempUserError = ReadCustomProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileModifiedBy, ref strModifiedByValue);
							}
							else
							{
								tempUserError = Strings.ModifiedByPropertyUnavailable();
							}
							if (tempUserError == string.Empty && strModifiedByValue != string.Empty)
							{
								tempUserError = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
							}
							break;

						case SystemUserUpdateOptions.DocumentProperties:
							if (strFilterMode != Strings.FilterByMetaInfoFile())
							{
								tempUserError = ReadOfficeDocumentProperty(sourceFilterPath, ImportSettings.MetadataSettings.FileModifiedBy, ref strModifiedByValue);
							}
							else
							{
								tempUserError = Strings.ModifiedByDocumentPropertyUnavailable();
							}
							if (tempUserError == string.Empty && strModifiedByValue != string.Empty)
							{
								tempUserError = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
							}
							break;

						// SystemAttribute takes the UPN straight from the list item's modified
						// field. strModifiedByValue is not changed and no resolution error can
						// arise.
						case SystemUserUpdateOptions.SystemAttribute:
							strModifiedByUPNValue = sourceFile.GetListItemValue(AppConfig.ModifiedFieldName, Strings.ListItemUserFormat());
							break;
					}

					strMappedModifiedByValue = strModifiedByValue;
					if (!string.IsNullOrEmpty(tempUserError.Trim()) && !tempUserError.Trim().EndsWith(Strings.ErrorSeparator()))
					{
						tempUserError += Strings.ErrorSeparator();
					}
					if (tempUserError != string.Empty)
					{
						string temp = "";
						if (ImportSettings.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.Mapping || ImportSettings.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.Specify)
						{
							if (!string.Equals(ImportSettings.MetadataSettings.AlternateFileModifiedBy, Strings.NoAlternateValue(), StringComparison.InvariantCultureIgnoreCase))
							{
								strModifiedByValue = ImportSettings.MetadataSettings.AlternateFileModifiedBy;
								temp = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
								if (string.IsNullOrEmpty(temp))
								{
									tempUserError = tempUserError + Strings.AlternateValueUsed() + ImportSettings.MetadataSettings.AlternateFileModifiedBy + Strings.MessageSuffix();
									blnAlternateUsed = true;
								}
								else
								{
									tempUserError = tempUserError + Strings.Separator() + temp;
								}
							}
							else
							{
								tempUserError += Strings.ErrorTerminator();
							}
						}

						if (!string.IsNullOrEmpty(tempUserError) && !blnAlternateUsed)
						{
							temp = "";
							permissionSettings = PermissionsMappingSettings.RetrievePermissionsMapping(AppConfig2.NtfsOptions.UserMappingFile, true, false);
							if (permissionSettings != null && !string.IsNullOrEmpty(strMappedModifiedByValue))
							{
								List<MappingUsers> mappingUsers2 = permissionSettings.PermissionsMapping.UsersList;
								string Destination2 = string.Empty;
								foreach (MappingUsers arg in mappingUsers2)
								{
									if (string.Equals(arg.Source, strMappedModifiedByValue, StringComparison.InvariantCultureIgnoreCase))
									{
										Destination2 = arg.Destination;
										break;
									}
								}
								strModifiedByValue = Destination2;
								if (!string.IsNullOrEmpty(strModifiedByValue))
								{
									temp = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
									if (string.IsNullOrEmpty(temp))
									{
										tempUserError = tempUserError + Strings.ModifiedByUserMappingUsed() + AppConfig2.NtfsOptions.UserMappingFile + Strings.MessageSuffix();
										blnAlternateUsed = true;
									}
									else
									{
										tempUserError = tempUserError + Strings.UserErrorSeparator() + temp;
									}
								}
							}
						}

						if (!string.IsNullOrEmpty(tempUserError) && !blnAlternateUsed)
						{
							temp = "";
							permissionSettings = PermissionsMappingSettings.RetrievePermissionsMapping(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
							if (permissionSettings != null && !string.IsNullOrEmpty(strMappedModifiedByValue))
							{
								List<MappingDomains> mappingDomains2 = permissionSettings.PermissionsMapping.DomainsList;
								string Destination3 = string.Empty;
								new DomainContext();
								string strDomainName = DomainHelper.GetDomainName(strMappedModifiedByValue);
								string tmpstring2 = DomainHelper.GetUserName(strMappedModifiedByValue);
								foreach (MappingDomains arg in mappingDomains2)
								{
									string text = arg.Source;
									char[] separator = new char[1];
									separator[0] = ',';
									string[] array = text.Split(separator);
									foreach (string str in array)
									{
										if (string.Equals(str.Trim(), strDomainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
										{
											if (arg.Destination.Contains('.'))
											{
												Destination3 = tmpstring2 + Strings.UpnSeparator() + arg.Destination;
												break;
											}
											Destination3 = arg.Destination + Strings.DomainSeparator() + tmpstring2;
											break;
										}
									}
								}
								strModifiedByValue = Destination3;
								if (!string.IsNullOrEmpty(strModifiedByValue))
								{
									temp = AppConfig.UserResolver.ResolveUser(strModifiedByValue, out strModifiedByUPNValue);
									if (string.IsNullOrEmpty(temp))
									{
										tempUserError = tempUserError + Strings.DomainMappingUsed() + AppConfig2.NtfsOptions.DomainMappingFile + Strings.MessageSuffix();
										blnAlternateUsed = true;
									}
									else
									{
										tempUserError = tempUserError + Strings.UserErrorSeparator() + temp;
									}
								}
							}
						}
					}

					if (tempUserError != string.Empty)
					{
						if (blnAlternateUsed)
						{
							blnChangeCreatedModifiedBy = false;
						}
						else
						{
							blnChangeCreatedModifiedBy = blnChangeCreatedModifiedBy || tempUserError != string.Empty;
						}
						strUserErrorMessage = CombinePath(string.IsNullOrEmpty(strUserErrorMessage) ? strCheckErrorMessage : strUserErrorMessage, tempUserError);
					}
				}
			}
			else
			{
				// The text from BuildAuthorMetadata turns blnChangeCreatedModifiedBy on and is
				// placed after the date errors.
				blnChangeCreatedModifiedBy = blnChangeCreatedModifiedBy || strCreatedByErrorMessage != string.Empty;
				strUserErrorMessage = CombinePath(strCheckErrorMessage, strCreatedByErrorMessage);
			}

			// The check-in comment is written into the shared AppConfig2 check-in settings. That
			// value stays in place until the next file overwrites it.
			if (ImportSettings != null)
			{
				switch (ImportSettings.MetadataSettings.CheckInCommentOption)
				{
					case CheckInCommentOptions.SKIP:
						AppConfig2.CheckInSettings.Comments = "";
						break;

					case CheckInCommentOptions.Specify:
						// The comment that is stored is
						// ImportSettings.MetadataSettings.CheckInComments as it stands after this
						// call.
						ExpandPathTemplate(ImportSettings.MetadataSettings.CheckInComments, true);
						AppConfig2.CheckInSettings.Comments = ImportSettings.MetadataSettings.CheckInComments;
						break;

					case CheckInCommentOptions.Column:
						// When the row or the column is missing, the comment set for the previous
						// file is left in place.
						if (dataRows != null && dataRows.Length != 0 && ConnectedSourceTable.Columns.Contains(ImportSettings.MetadataSettings.CheckInComments))
						{
							AppConfig2.CheckInSettings.Comments = dataRows[0][ImportSettings.MetadataSettings.CheckInComments].ToString();
						}
						break;
				}
			}
			// The conditional operator binds more loosely than the ORs, so this is the OR of all
			// five flags. For example, if only clientLiteralPresent is true, the ORs give false,
			// the conditional picks clientLiteralPresent, and the result is true.
			blnFileExclusionProperties = blnFileExclusionProperties || CBHYPERLINKExists || CBMANAGEDPROPERTYExists || SPAppendPrepends ? true : clientLiteralPresent;
			dataRows = null;
		}
	}
}
