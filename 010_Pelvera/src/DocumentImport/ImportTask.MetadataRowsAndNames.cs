/*
 * Populates a DataRow with per-file metadata values fetched by key through TryGetPropertyValue,
 * checks a populated row against a filter expression by loading it alone into a DataTable, and
 * builds target file and folder names. The name builders pick a base name from the import
 * profile's metadata settings and let certain task types override it. They then run each renaming
 * rule row in order through ValidateRenamingRule and optionally truncate; for files they re-append
 * the original extension. Apart from TruncateTo, each method wraps its work in a try block and
 * writes failures to ErrorLog.ActiveErrorLogWriter. Callers therefore get a partly filled row, a
 * fallback result or an empty string rather than an exception.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT.Controls;

namespace DocumentImport
{
	public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
	{
		/// <summary>
		/// Writes eight string values into the given row, each read with TryGetPropertyValue for
		/// the file's extension and a fixed key, and returns the same row instance. The extension
		/// is the text after the last ExtensionSeparator, without the separator; a path with no
		/// separator passes an empty extension. A null row is returned unchanged with nothing
		/// written. Any exception, such as one from the row indexer when a named column is absent
		/// from its table, stops the remaining writes and is logged, leaving earlier columns set.
		/// </summary>
		private DataRow FillFileMetadata(string filePath, DataRow row)
		{
			DataRow metadataRow = row;
			string errors = string.Empty;
			// For example, if the last separator sits at index 9 of a 13-character path,
			// Substring(10) yields the final 3 characters.
			string extension = filePath.Contains(Resources.Messages.ExtensionSeparator()) ? filePath.Substring(filePath.LastIndexOf(Resources.Messages.ExtensionSeparator()) + 1) : string.Empty;
			try
			{
				if (metadataRow != null)
				{
					string error = string.Empty;
					string value = string.Empty;
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey1(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn1()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey2(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn2()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey3(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn3()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey4(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn4()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey5(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn5()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey6(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn6()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey7(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn7()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.FileMetadataKey8(), out value, out error);
					metadataRow[Resources.Messages.FileMetadataColumn8()] = value;
					ImportTask.CombinePath(errors, error);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.FillFileMetadataFailed(), new object[]
				{
					Resources.Messages.FillFileMetadataFailedPrefix(),
					errors,
					Resources.Messages.FillFileMetadataFailedDetail(),
					ex.Message
				});
			}
			return metadataRow;
		}
		/// <summary>
		/// Fills the extended columns of the row in place and returns the same instance, in three
		/// phases: four leading values, three dates in their own try block, then the remaining
		/// sixteen values. Numeric columns receive int.TryParse results, so a missing or
		/// non-numeric value stores 0. A null row skips everything. The extension is computed the
		/// same way as in FillFileMetadata.
		/// </summary>
		private DataRow FillExtendedMetadata(string filePath, DataRow row)
		{
			DataRow metadataRow = row;
			string errors = string.Empty;
			string extension = filePath.Contains(Resources.Messages.ExtensionSeparator()) ? filePath.Substring(filePath.LastIndexOf(Resources.Messages.ExtensionSeparator()) + 1) : string.Empty;
			string error = string.Empty;
			string value = string.Empty;
			if (metadataRow != null)
			{
				try
				{
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey1(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn1()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey2(), out value, out error);
					int number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn2()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey3(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn3()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey4(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn4()] = number;
					ImportTask.CombinePath(errors, error);
					// A warning for the first four values is written only when errors is not empty
					// at this point.
					if (!string.IsNullOrEmpty(errors))
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.WarningLogSource(), Resources.Messages.ExtendedMetadataFailed(), new object[]
						{
							Resources.Messages.ExtendedMetadataMissing(),
							errors
						});
					}
					// The date block has its own catch, so a bad date is logged as a warning and
					// the later non-date columns are still filled.
					DateTime dateValue;
					try
					{
						errors = string.Empty;
						dateValue = DateTime.MinValue;
						this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey5(), out value, out error);
						// DateTime.Parse throws on an empty or unparsable value, which jumps to
						// the catch and leaves the ExtendedColumn6 and ExtendedColumn7 writes
						// undone; those two use TryParse instead.
						dateValue = DateTime.Parse(value, CultureInfo.CurrentCulture);
						metadataRow[Resources.Messages.ExtendedColumn5()] = dateValue.ToShortDateString();
						ImportTask.CombinePath(errors, error);
						dateValue = DateTime.MinValue;
						this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey6(), out value, out error);
						// When TryParse fails it sets dateValue to DateTime.MinValue, so the
						// column receives MinValue's short date text rather than being skipped.
						// ToShortDateString formats with the current culture, the same culture
						// used for parsing.
						DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out dateValue);
						metadataRow[Resources.Messages.ExtendedColumn6()] = dateValue.ToShortDateString();
						ImportTask.CombinePath(errors, error);
						dateValue = DateTime.MinValue;
						this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey7(), out value, out error);
						DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out dateValue);
						metadataRow[Resources.Messages.ExtendedColumn7()] = dateValue.ToShortDateString();
						ImportTask.CombinePath(errors, error);
					}
					catch (Exception dateException)
					{
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.WarningLogSource(), Resources.Messages.ExtendedMetadataFailed(), new object[]
						{
							Resources.Messages.DateMetadataFailedPrefix(),
							Resources.Messages.DateMetadataFailedDetail(),
							errors,
							dateException.Message
						});
					}
					errors = string.Empty;
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey8(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn8()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey9(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn9()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey10(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn10()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey11(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn11()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey12(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn12()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey13(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn13()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey14(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn14()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey15(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn15()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey16(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn16()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey17(), out value, out error);
					// bool.TryParse sets flag to false on failure, so unparsable or empty text
					// stores false.
					bool flag;
					bool.TryParse(value, out flag);
					metadataRow[Resources.Messages.ExtendedColumn17()] = flag;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey18(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn18()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey19(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn19()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey20(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn20()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey21(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn21()] = number;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey22(), out value, out error);
					metadataRow[Resources.Messages.ExtendedColumn22()] = value;
					ImportTask.CombinePath(errors, error);
					this.TryGetPropertyValue(extension, Resources.Messages.ExtendedKey23(), out value, out error);
					number = 0;
					int.TryParse(value, out number);
					metadataRow[Resources.Messages.ExtendedColumn23()] = number;
					ImportTask.CombinePath(errors, error);
				}
				catch (Exception ex)
				{
					// An exception anywhere in the three phases, for example from a column name
					// missing in the row's table, stops the remaining writes; columns already
					// written keep their values.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.ExtendedMetadataFailed(), new object[]
					{
						Resources.Messages.ExtendedMetadataFailedPrefix(),
						Resources.Messages.ExtendedMetadataFailedDetail(),
						errors,
						ex.Message
					});
				}
			}
			return metadataRow;
		}
		/// <summary>
		/// Reports whether the row satisfies the configured filter by making it the sole row of a
		/// scratch table and running DataTable.Select on it. With useAlternateTable the scratch
		/// table is altTable and the filter is ArchivePath; otherwise it is mainTable and
		/// OutputPath. When hasTokens is set, TargetSchema is the filter in either case. Because
		/// the table holds at most one row, exactly one match means the row passes. The result
		/// starts as ErrorOccurred, so a null scratch table returns ErrorOccurred with an empty
		/// errorMessage and nothing logged.
		/// </summary>
		private ImportTask.MetadataRuleValidationResult ValidateMetadataRule(DataRow row, bool useAlternateTable, out string errorMessage)
		{
			ImportTask.MetadataRuleValidationResult result = ImportTask.MetadataRuleValidationResult.ErrorOccurred;
			errorMessage = string.Empty;
			bool isAlternate = useAlternateTable;
			DataRow currentRow = row;
			if (isAlternate)
			{
				if (this.altTable != null)
				{
					try
					{
						// Clearing first makes the Select below see only the current row; a null
						// row leaves the table empty, so a non-empty filter then finds zero
						// matches and yields NotSatisfied.
						this.altTable.Rows.Clear();
						if (currentRow != null)
						{
							// Rows.Add throws if the row already belongs to another table; that
							// lands in the catch and yields ErrorOccurred with the message
							// prefixed by ErrorPrefix.
							this.altTable.Rows.Add(currentRow);
							this.altTable.AcceptChanges();
						}
						// An empty filter path counts as satisfied without running Select.
						if (this.ArchivePath != string.Empty)
						{
							DataRow[] matches;
							if (this.hasTokens)
							{
								matches = this.altTable.Select(this.TargetSchema);
							}
							else
							{
								matches = this.altTable.Select(this.ArchivePath);
							}
							if (matches != null && matches.Length == 1)
							{
								result = ImportTask.MetadataRuleValidationResult.Satisfied;
							}
							else
							{
								result = ImportTask.MetadataRuleValidationResult.NotSatisfied;
							}
						}
						else
						{
							result = ImportTask.MetadataRuleValidationResult.Satisfied;
						}
					}
					catch (Exception ex)
					{
						result = ImportTask.MetadataRuleValidationResult.ErrorOccurred;
						errorMessage = Resources.Messages.ErrorPrefix() + ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.MetadataRuleFailed(), new object[]
						{
							ex.Message,
							this.ArchivePath
						});
					}
				}
			}
			else
			{
				// Same steps as the alternate branch, against mainTable, with OutputPath as the
				// filter when hasTokens is false.
				if (this.mainTable != null)
				{
					try
					{
						this.mainTable.Rows.Clear();
						if (currentRow != null)
						{
							this.mainTable.Rows.Add(currentRow);
							this.mainTable.AcceptChanges();
						}
						if (this.OutputPath != string.Empty)
						{
							DataRow[] matches;
							if (this.hasTokens)
							{
								matches = this.mainTable.Select(this.TargetSchema);
							}
							else
							{
								matches = this.mainTable.Select(this.OutputPath);
							}
							if (matches != null && matches.Length == 1)
							{
								result = ImportTask.MetadataRuleValidationResult.Satisfied;
							}
							else
							{
								result = ImportTask.MetadataRuleValidationResult.NotSatisfied;
							}
						}
						else
						{
							result = ImportTask.MetadataRuleValidationResult.Satisfied;
						}
					}
					catch (Exception ex)
					{
						result = ImportTask.MetadataRuleValidationResult.ErrorOccurred;
						errorMessage = Resources.Messages.ErrorPrefix() + ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.MetadataRuleFailed(), new object[]
						{
							ex.Message,
							this.OutputPath
						});
					}
				}
			}
			return result;
		}
		/// <summary>
		/// Derives the folder path below the source root by cutting a leading prefix off path by
		/// length alone. When the destination root equals PathSeparator (case-insensitive), the cut
		/// length is the source location's full path. Otherwise the cut length is the source folder
		/// path and the destination prefix is prepended. For example, a 20-character path under a
		/// 12-character source path gives its last 8 characters. A path shorter than the cut length
		/// makes Substring throw; that is logged and the empty string is returned.
		/// </summary>
		private string GetRelativeFolderPath(FieldSet fieldSet, string path)
		{
			string relativePath = string.Empty;
			try
			{
				if (string.Equals(fieldSet.GetDestinationRoot(), Resources.Messages.PathSeparator(), StringComparison.InvariantCultureIgnoreCase))
				{
					relativePath = path.Substring(fieldSet.GetSourceLocation().GetFullPath().Length);
				}
				else
				{
					relativePath = fieldSet.GetDestinationPrefix() + path.Substring(fieldSet.GetSourceFolderPath().Length);
				}
				// Only one trailing separator is removed: the last separator is the trailing one,
				// so the substring drops just that character.
				if (relativePath.EndsWith(Resources.Messages.PathSeparator()))
				{
					relativePath = relativePath.Substring(0, relativePath.LastIndexOf(Resources.Messages.PathSeparator()));
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.RelativePathFailed(), ex.Message);
			}
			return relativePath;
		}
		/// <summary>
		/// Builds the target file name in a fixed order: keep the original extension, choose a base
		/// name from the profile's FileNameOption, and apply a task-type override. It then strips
		/// any extension from the chosen name, runs the renaming rules, truncates and re-appends
		/// the extension. isValid starts true and reports renaming rule errors; ruleError receives
		/// the error text from the latest rule evaluated. On an exception the message is logged and
		/// the name built up to that point is returned, trimmed.
		/// </summary>
		private string BuildFileName(string sourcePath, string fileName, string overrideName, string alternateName, Dictionary<string, object> values, ref bool isValid, ref string ruleError)
		{
			string nameOverride = string.Empty;
			string alternateOverride = string.Empty;
			string extension = string.Empty;
			string attributeError = string.Empty;
			string sourceFile = string.Empty;
			string newName = string.Empty;
			string renamedName = string.Empty;
			Dictionary<string, object> valueMap = null;
			try
			{
				sourceFile = sourcePath;
				newName = fileName;
				nameOverride = overrideName;
				alternateOverride = alternateName;
				valueMap = values;
				isValid = true;
				if (newName.IndexOf(Resources.Messages.ExtensionSeparator()) >= 0)
				{
					// Unlike the metadata fillers, this extension keeps its separator, so the
					// final append restores the full suffix; a fileName without a separator gets
					// an empty extension.
					extension = newName.Substring(newName.LastIndexOf(Resources.Messages.ExtensionSeparator()));
				}
				if (this.ImportProfile != null)
				{
					switch (this.ImportProfile.MetadataSettings.FileNameOption)
					{
					// SetFileName and Use_Filename_as_is behave identically: the configured
					// FileName plus extension, else AlternateFileName plus extension, else the
					// original fileName with an error logged. TrimEnd with an empty char array
					// removes trailing white space.
					case MetadataNameOptions.SetFileName:
						newName = this.ImportProfile.MetadataSettings.FileName + extension.TrimEnd(new char[0]);
						if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FileName))
						{
							if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.AlternateFileName))
							{
								newName = fileName;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFileNameFailed(), new object[]
								{
									Resources.Messages.NameMissingPrefix(),
									Resources.Messages.FileNameMissing(),
									fileName
								});
							}
							else
							{
								newName = this.ImportProfile.MetadataSettings.AlternateFileName + extension.TrimEnd(new char[0]);
							}
						}
						break;
					// The configured FileName is passed to GetFileAttribute as what to read from
					// the source file; an empty setting or an empty result falls back to the
					// original fileName without logging.
					case MetadataNameOptions.SelectFileColumn:
					case MetadataNameOptions.SetFileStatement:
						if (!string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FileName))
						{
							newName = this.GetFileAttribute(this.ImportProfile.MetadataSettings.FileName, sourceFile, out attributeError);
						}
						else
						{
							newName = fileName;
						}
						if (string.IsNullOrEmpty(newName))
						{
							newName = fileName;
						}
						break;
					// Keys are matched against FileName lower-cased; a missing key or a value that
					// is blank after trimming leaves newName as the original fileName.
					case MetadataNameOptions.GetFileNamefromDB:
						if (valueMap != null && valueMap.Count > 0 && valueMap.ContainsKey(this.ImportProfile.MetadataSettings.FileName.ToLower()) && !string.IsNullOrEmpty(valueMap[this.ImportProfile.MetadataSettings.FileName.ToLower()].ToString().Trim()))
						{
							newName = valueMap[this.ImportProfile.MetadataSettings.FileName.ToLower()].ToString() + extension.TrimEnd(new char[0]);
						}
						break;
					// An empty result from ApplyRenameRule falls back to the original fileName and
					// is logged with the source path.
					case MetadataNameOptions.SelectMetadata_AND_to_Separator:
						newName = this.ApplyRenameRule(this.ImportProfile.MetadataSettings.FileName, valueMap, sourcePath, out attributeError);
						if (string.IsNullOrEmpty(newName))
						{
							newName = fileName;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFileNameFailed(), Resources.Messages.FileNameRuleEmptyPrefix() + sourcePath + Resources.Messages.FileNameRuleEmptySuffix());
						}
						break;
					case MetadataNameOptions.Use_Filename_as_is:
						newName = this.ImportProfile.MetadataSettings.FileName + extension.TrimEnd(new char[0]);
						if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FileName))
						{
							if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.AlternateFileName))
							{
								newName = fileName;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFileNameFailed(), new object[]
								{
									Resources.Messages.NameMissingPrefix(),
									Resources.Messages.FileNameMissing(),
									fileName
								});
							}
							else
							{
								newName = this.ImportProfile.MetadataSettings.AlternateFileName + extension.TrimEnd(new char[0]);
							}
						}
						break;
					}
				}
				// Only the four NameOverrideTaskType values allow an override. When nameOverride
				// is empty but alternateOverride is set, the alternate name is used and the
				// extension becomes OverrideExtension, which is what gets appended at the end.
				if (this.TaskType == Resources.Messages.NameOverrideTaskType1() || this.TaskType == Resources.Messages.NameOverrideTaskType2() || this.TaskType == Resources.Messages.NameOverrideTaskType3() || this.TaskType == Resources.Messages.NameOverrideTaskType4())
				{
					if (string.IsNullOrEmpty(nameOverride) && !string.IsNullOrEmpty(alternateOverride))
					{
						nameOverride = alternateOverride;
						extension = Resources.Messages.OverrideExtension();
					}
					if (!string.IsNullOrEmpty(nameOverride))
					{
						newName = nameOverride;
					}
				}
				// Any extension is stripped from whatever name was chosen so the saved extension
				// is not doubled; for a name with several separators only the part from the last
				// one is removed.
				if (newName.IndexOf(Resources.Messages.ExtensionSeparator()) >= 0)
				{
					newName = newName.Substring(0, newName.LastIndexOf(Resources.Messages.ExtensionSeparator()));
				}
				// Rules run in array order, each seeing the output of the previous satisfied rule.
				// A satisfied rule sets isValid back to true and an errored rule sets it false, so
				// the final value reflects whichever of these came last. NotSatisfied rules change
				// neither the name nor isValid.
				if (this.FileRenamingRules != null && this.FileRenamingRules.Length > 0)
				{
					DataRow[] array = this.FileRenamingRules;
					for (int i = 0; i < array.Length; i++)
					{
						DataRow rule = array[i];
						ImportTask.RenamingRuleValidationResult ruleResult = this.ValidateRenamingRule(newName, rule[Resources.Messages.RenameRuleFindColumn()].ToString(), rule[Resources.Messages.RenameRuleReplaceColumn()].ToString(), out renamedName, out ruleError);
						if (ruleResult == ImportTask.RenamingRuleValidationResult.Satisfied)
						{
							newName = renamedName;
							isValid = true;
						}
						else if (ruleResult == ImportTask.RenamingRuleValidationResult.ErrorOccurred)
						{
							isValid = false;
						}
					}
				}
				// The limit covers base name plus extension: with MaxFileNameLength 20 and an
				// extension of length 4, the base is cut to 16. If the extension is as long as the
				// limit, the length passed is zero or less and TruncateTo leaves the name alone.
				if (this.LimitFileNameLength)
				{
					newName = this.TruncateTo(newName, this.MaxFileNameLength - extension.Length);
				}
				// Trimming before appending removes white space that truncation or rules left
				// between the base name and the extension.
				newName = newName.Trim() + extension;
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFileNameFailed(), ex.Message);
			}
			return newName.Trim();
		}
		/// <summary>
		/// Builds a folder name by the same sequence as BuildFileName but without extension
		/// handling: profile FolderNameOption, optional override, renaming rules, then optional
		/// truncation to MaxFolderNameLength. skipMetadataName bypasses the profile step so
		/// folderName is the starting name. applyOverride must be true for overrideName to be
		/// considered, and folders have no alternate override.
		/// </summary>
		private string BuildFolderName(string sourcePath, string folderName, string overrideName, bool applyOverride, Dictionary<string, object> values, ref bool isValid, ref string ruleError, bool skipMetadataName = false)
		{
			string nameOverride = string.Empty;
			string attributeError = string.Empty;
			string newName = string.Empty;
			string sourceFolder = string.Empty;
			string renamedName = string.Empty;
			Dictionary<string, object> valueMap = null;
			try
			{
				nameOverride = overrideName;
				newName = folderName;
				sourceFolder = sourcePath;
				valueMap = values;
				isValid = true;
				ImportTask.RenamingRuleValidationResult ruleResult;
				if (this.ImportProfile != null && !skipMetadataName)
				{
					MetadataNameOptions nameOption = this.ImportProfile.MetadataSettings.FolderNameOption;
					switch (nameOption)
					{
					case MetadataNameOptions.SetFileName:
						newName = this.ImportProfile.MetadataSettings.FolderName;
						if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FolderName))
						{
							if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.AlternateFolderName))
							{
								newName = folderName;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFolderNameWarning(), new object[]
								{
									Resources.Messages.NameMissingPrefix(),
									Resources.Messages.FolderNameMissing(),
									folderName
								});
							}
							else
							{
								newName = this.ImportProfile.MetadataSettings.AlternateFolderName;
							}
						}
						break;
					case MetadataNameOptions.SelectFileColumn:
					case MetadataNameOptions.SetFileStatement:
						if (!string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FolderName))
						{
							newName = this.GetDirectoryAttribute(this.ImportProfile.MetadataSettings.FolderName, sourceFolder, out attributeError);
						}
						else
						{
							newName = folderName;
						}
						// Unlike the file case, an empty attribute result here is logged before
						// falling back to folderName.
						if (string.IsNullOrEmpty(newName))
						{
							newName = folderName;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFolderNameFailed(), new object[]
							{
								Resources.Messages.FolderNameAttributeMissing(),
								sourcePath
							});
						}
						break;
					case MetadataNameOptions.GetFileNamefromDB:
						// Unlike the file case, the value is not trimmed before the emptiness
						// test, so a white-space-only value is accepted and then trimmed away on
						// return, giving an empty folder name.
						if (valueMap != null && valueMap.Count > 0 && valueMap.ContainsKey(this.ImportProfile.MetadataSettings.FolderName.ToLower()) && !string.IsNullOrEmpty(valueMap[this.ImportProfile.MetadataSettings.FolderName.ToLower()].ToString()))
						{
							newName = valueMap[this.ImportProfile.MetadataSettings.FolderName.ToLower()].ToString();
						}
						break;
					case MetadataNameOptions.SelectMetadata_AND_to_Separator:
						newName = this.ApplyRenameRule(this.ImportProfile.MetadataSettings.FolderName, valueMap, sourceFolder, out attributeError);
						if (string.IsNullOrEmpty(newName))
						{
							newName = folderName;
							ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFolderNameFailed(), Resources.Messages.FolderNameRuleEmptyPrefix() + sourcePath + Resources.Messages.FolderNameRuleEmptySuffix());
						}
						break;
					case MetadataNameOptions.Use_Filename_as_is:
						newName = this.ImportProfile.MetadataSettings.FolderName;
						if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.FolderName))
						{
							if (string.IsNullOrEmpty(this.ImportProfile.MetadataSettings.AlternateFolderName))
							{
								newName = folderName;
								ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFolderNameWarning(), new object[]
								{
									Resources.Messages.NameMissingPrefix(),
									Resources.Messages.FolderNameMissing(),
									folderName
								});
							}
							else
							{
								newName = this.ImportProfile.MetadataSettings.AlternateFolderName;
							}
						}
						break;
					}
				}
				if (applyOverride)
				{
					if (this.TaskType == Resources.Messages.NameOverrideTaskType1() || this.TaskType == Resources.Messages.NameOverrideTaskType2() || this.TaskType == Resources.Messages.NameOverrideTaskType3() || this.TaskType == Resources.Messages.NameOverrideTaskType4())
					{
						if (!string.IsNullOrEmpty(nameOverride))
						{
							newName = nameOverride;
						}
					}
				}
				// Same rule loop as in BuildFileName: each satisfied rule feeds the next, and
				// isValid ends as set by the last satisfied or errored rule.
				if (this.FolderRenamingRules != null && this.FolderRenamingRules.Length > 0)
				{
					DataRow[] array = this.FolderRenamingRules;
					for (int i = 0; i < array.Length; i++)
					{
						DataRow rule = array[i];
						ruleResult = this.ValidateRenamingRule(newName, rule[Resources.Messages.RenameRuleFindColumn()].ToString(), rule[Resources.Messages.RenameRuleReplaceColumn()].ToString(), out renamedName, out ruleError);
						if (ruleResult == ImportTask.RenamingRuleValidationResult.Satisfied)
						{
							newName = renamedName;
							isValid = true;
						}
						else if (ruleResult == ImportTask.RenamingRuleValidationResult.ErrorOccurred)
						{
							isValid = false;
						}
					}
				}
				if (this.LimitFolderNameLength)
				{
					newName = this.TruncateTo(newName, this.MaxFolderNameLength);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ErrorLogSource(), Resources.Messages.BuildFolderNameFailed(), ex.Message);
			}
			return newName.Trim();
		}
		/// <summary>
		/// Returns the first maxLength characters when value is longer; a value already short
		/// enough, or a maxLength of zero or less, comes back unchanged. For example, a
		/// 12-character value with maxLength 8 gives its first 8 characters.
		/// </summary>
		private string TruncateTo(string value, int maxLength)
		{
			if (value.Length <= maxLength || maxLength <= 0)
			{
				return value;
			}
			return value.Substring(0, maxLength);
		}
	}
}
