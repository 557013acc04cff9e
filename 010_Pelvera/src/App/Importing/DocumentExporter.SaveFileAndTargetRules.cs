/*
 * Processes one import item at a time: SaveFile reads a request from a CallContext, decides
 * whether the item is a file or a folder, reads and validates its mapped field values, and records
 * the outcome in an ItemInfo carried back inside a SyncRequest. If validation blocks the item,
 * SaveFile sets the failure or skip state itself; otherwise ApplyTargetRules sets priority and tag
 * from the existing-file and checked-out-user options. Both methods read shared instance state
 * such as isSimulation, Method and the option fields. SaveFile also updates warningCount and the
 * folder or file counters.
 */
namespace App.Importing
{
	using System;
	using System.Collections.Generic;
	using System.Collections.Specialized;
	using App.Importing.CallbackContracts;
	using App.Importing.Contracts;
	using ContentModel;
	using Export.Data;
	using Pelvera.DocKIT;

	public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, IImportStatus, IFolderImporter
	{
		/// <summary>
		/// Builds the SyncRequest for one item. An exception inside the outer try is logged and
		/// turned into a failed ItemInfo, so the method still returns a result. The finally block
		/// fills the result and disposes the identity and mapping set on every path.
		/// </summary>
		private SyncRequest SaveFile(CallContext context)
		{
			bool isFolder = false;
			int count = 0;
			double weight = 0d;
			string itemText = string.Empty;
			string status = ImportMessages.NotAvailable();
			string kind = ImportMessages.NotAvailable();
			string warnings = string.Empty;
			string label = string.Empty;
			string description = string.Empty;
			string operation = string.Empty;
			string title = string.Empty;
			string errors = string.Empty;
			bool succeeded = true;
			bool folderExists = false;
			bool isAsync = true;
			ContentFile file = null;
			ContentItem folder = null;
			ContentItem parentItem = null;
			FileIdentity identity = null;
			DocumentItem item = null;
			ContentTypeId contentTypeId = null;
			MappingSet mappingSet = null;
			ItemInfo info = null;
			Dictionary<string, object> parameters = null;
			Dictionary<CacheKey, StringCollection> mappings = null;
			List<FieldValue> sources = null;
			List<FieldValue> entries = null;
			SyncRequest result = null;

			try
			{
				try
				{
					info = new ItemInfo();
					result = new SyncRequest();
					count = context.Count;
					item = context.Request;
					parentItem = context.Options;
					parameters = context.Parameters;
					title = context.Title;
					isAsync = context.IsAsync;

					// The type checks are exact. An item whose runtime type derives from
					// ContentFile or ContentItem matches neither branch, which leaves file, folder
					// and identity null.
					if (typeof(ContentFile).Equals(item.GetType()))
					{
						file = (object)item as ContentFile;
						identity = file.GetIdentity();
						// A version whose text equals the default version text is reported as not
						// available, the same as having no version at all.
						kind = file.GetVersion() != null
							? (string.Equals(file.GetVersion().ToString(), ImportMessages.DefaultVersionText(), StringComparison.InvariantCulture) ? ImportMessages.NotAvailable() : file.GetVersion().ToString())
							: ImportMessages.NotAvailable();
						description = file.GetName();

						// A parent supplied through context.Options takes precedence over the
						// item's own parent.
						if (parentItem == null)
						{
							parentItem = file.GetParent();
						}

						itemText = ImportMessages.FileText();
						weight = context.Weight;
						result.Ratio = weight;
						result.Summary = context.Summary;
						targetExists = file.Exists();
					}
					else if (typeof(ContentItem).Equals(item.GetType()))
					{
						folder = (object)item as ContentItem;
						identity = folder.GetIdentity();
						description = folder.GetName();

						if (parentItem == null)
						{
							parentItem = folder.GetParent();
						}

						itemText = ImportMessages.FolderText();
						isFolder = true;
						folderExists = folder.Exists();
					}

					// Method is read once here. Any value other than the update, import, upload,
					// move or migrate values leaves operation empty, so the failure tags built
					// later end without operation text.
					string method = Method;

					if (method != null)
					{
						if (method == ImportMessages.MethodUpdate())
						{
							operation = ImportMessages.UpdateOperationText();
						}
						else if (method == ImportMessages.MethodImport() || method == ImportMessages.MethodUpload())
						{
							operation = isFolder ? ImportMessages.CreateFolderOperationText() : ImportMessages.UploadFileOperationText();
						}
						else if (method == ImportMessages.MethodMove() || method == ImportMessages.MethodMigrate())
						{
							operation = ImportMessages.MoveOperationText();
						}
					}

					info.Name = title;
					info.Description = description;
					info.Size = count;
					info.Modified = DateTime.Now;
					info.Status = status;
					info.Kind = kind;

					// Mapping sets are keyed by the identity's name.
					if (mappingSets.ContainsKey(identity.GetName()))
					{
						mappingSet = mappingSets[identity.GetName()];
					}

					// Captured before CollectMultiValueColumns replaces mappingSet.ColumnMappings,
					// so the result's Mappings holds the collection read at this point.
					mappings = mappingSet.ColumnMappings;
					sources = new List<FieldValue>();
					entries = new List<FieldValue>();

					// A failure while reading fields is logged and processing continues. A list
					// whose builder threw keeps the empty list created above, and validation below
					// then runs on that.
					try
					{
						sources = BuildFolderResults(parameters, identity, item, mappingSet, title);
						// Element 0 of the folder results carries the content type id, or null.
						contentTypeId = sources[0].Value == null ? null : (ContentTypeId)sources[0].Value;
						entries = CollectFieldValues(parameters, identity, item, parentItem, contentTypeId, mappingSet, title);
						mappingSet.ColumnMappings = CollectMultiValueColumns(entries, mappingSet.ColumnMappings);
					}
					catch (Exception ex)
					{
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LogSeverity(), new object[] { ImportMessages.FieldReadErrorText(), title, ex.Message });
					}

					warnings = GetFieldWarnings(sources, entries);
					errors = ValidateFieldValues(identity, item, parentItem, mappingSet.Fields, contentTypeId, entries, mappingSet.Rules);

					// In async mode, either errors or warnings block the item. In sync mode only
					// errors block it; warnings are counted and attached while the item still goes
					// through ApplyTargetRules.
					if (isAsync)
					{
						if (!string.IsNullOrEmpty(errors) || !string.IsNullOrEmpty(warnings))
						{
							// A folder that already exists is recorded as skipped with priority 20
							// rather than failed. The finally block still routes it to
							// ProcessFolderItem because isFolder is set.
							if (isFolder && folderExists)
							{
								info.Tag = ImportMessages.FolderExistsSkippedText();
								info.Priority = 20;
							}
							else
							{
								// Errors take precedence: only one of the two strings gets its
								// prefix, and Category shows errors when there are any and
								// warnings otherwise.
								if (!string.IsNullOrEmpty(errors))
								{
									errors = CombinePath(ImportMessages.ErrorsPrefix(), errors);
								}
								else if (!string.IsNullOrEmpty(warnings))
								{
									warnings = CombinePath(ImportMessages.WarningsPrefix(), warnings);
								}

								info.Priority = -1;
								info.Category = string.IsNullOrEmpty(errors) ? warnings : errors;
								// The tag is the failed prefix, the item text, a simulated or
								// validation suffix, and the operation text chosen above.
								info.Tag = string.Concat(ImportMessages.FailedToPrefix(), itemText, isSimulation ? ImportMessages.SimulatedSuffix() : ImportMessages.ValidationSuffix(), operation);
								info.Label = string.Empty;
								succeeded = false;
							}
						}
						else
						{
							succeeded = ApplyTargetRules(info, result, file, folder, identity, sources, true);
						}
					}
					else if (!string.IsNullOrEmpty(errors))
					{
						if (isFolder && folderExists)
						{
							info.Tag = ImportMessages.FolderExistsSkippedText();
							info.Priority = 20;
						}
						else
						{
							info.Category = CombinePath(ImportMessages.ErrorsPrefix(), errors);
							info.Priority = -1;
							info.Tag = string.Concat(ImportMessages.FailedToPrefix(), itemText, isSimulation ? ImportMessages.SimulatedSuffix() : ImportMessages.ValidationSuffix(), operation);
						}

						info.Label = string.Empty;
						succeeded = false;
					}
					else
					{
						if (!string.IsNullOrEmpty(warnings))
						{
							warningCount++;
							info.Category = CombinePath(ImportMessages.WarningsPrefix(), warnings);
						}

						succeeded = ApplyTargetRules(info, result, file, folder, identity, sources, false);
					}
				}
				catch (Exception ex)
				{
					// Any unexpected exception gives priority -4 and uses the exception message as
					// the category.
					Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LogSeverity(), new object[] { ex.Message, ex.StackTrace });
					info.Priority = -4;
					info.Tag = string.Concat(ImportMessages.FailedToPrefix(), itemText, ImportMessages.FailedSuffix());
					info.Category = ex.Message;
					info.Label = string.Empty;
					succeeded = false;
				}
			}
			finally
			{
				// Only failed or skipped items write an entry line and update counters here. A
				// non-folder item with priority 20 is counted through CountFolderItem, and every
				// other non-folder failure goes through CountFileItem.
				if (!succeeded)
				{
					WriteEntryLine(info);

					if (isFolder)
					{
						ProcessFolderItem(count, identity.GetName(), title, folder.GetName(), warnings);
					}
					else if (info.Priority == 20)
					{
						CountFolderItem(count, identity != null ? identity.GetName() : null, weight);
					}
					else
					{
						CountFileItem(count, identity != null ? identity.GetName() : null, weight);
					}
				}

				result.Retries = count;
				result.Title = title;
				// sources and entries are always non-null here unless the failure happened before
				// they were created, in which case the result gets null for them.
				result.Sources = sources != null ? sources.ToArray() : null;
				result.Entries = entries != null ? entries.ToArray() : null;
				result.Mappings = mappings;
				result.Result = info;
				result.Envelope = item;
				// Progress is shown only when the item succeeded.
				result.ShowProgress = succeeded;

				// Disposal happens in the finally block, so it runs after an exception as well.
				// The mapping set is disposed after its ColumnMappings reference was copied into
				// result.Mappings.
				if (identity != null)
				{
					identity.Dispose();
				}

				if (mappingSet != null)
				{
					mappingSet.Dispose();
				}
			}

			return result;
		}

		/// <summary>
		/// Returns true when the item should proceed and false when it is skipped or fails, writing
		/// priority, tag, category and label into info. The steps run in order: label, then the
		/// optional mapping note, then either the file rules or the folder check in update mode.
		/// </summary>
		private bool ApplyTargetRules(ItemInfo info, SyncRequest result, ContentFile file, ContentItem folder, FileIdentity identity, List<FieldValue> sources, bool isAsync)
		{
			// A non-empty label built from the field values replaces any label already on info.
			string label = BuildLabel(sources);

			if (!string.IsNullOrEmpty(label))
			{
				info.Label = label;
			}

			// The mapping note is appended only in simulation when NTFS mapping comes from the
			// mapping and mappingNoteWritten is false. This method never sets that flag.
			if (isSimulation && ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && !mappingNoteWritten)
			{
				info.Label = CombinePath(info.Label, string.Concat(ImportMessages.MappingNotePrefix(), Path, ImportMessages.MappingNoteSuffix()));
			}

			if (file != null)
			{
				// For any method other than update, the item's existence and existingFileOption
				// decide the outcome. In update mode the rules jump to the checked-out handling
				// further down.
				if (Method != ImportMessages.MethodUpdate())
				{
					// A file that does not yet exist is imported with priority 1, whatever the
					// existing-file option is.
					if (!file.Exists())
					{
						info.Priority = 1;
						info.Tag = isSimulation ? ImportMessages.WouldBeImportedText() : ImportMessages.ImportedText();
						return true;
					}

					switch (existingFileOption)
					{
					case BufferingSettings.ExistingFileSettingsOptions.DontOverwrite:
						info.Priority = 20;
						info.Tag = ImportMessages.SkippedExistingText();
						info.Category = string.Empty;
						info.Label = string.Empty;
						return false;
					case BufferingSettings.ExistingFileSettingsOptions.Overwrite:
						string publishError = string.Empty;
						string importError = string.Empty;

						if (isSimulation)
						{
							info.Priority = 2;
							info.Tag = ImportMessages.WouldBeOverwrittenText();
							return true;
						}

						// When the file is checked out and publishing fails, the publish error
						// gets the checked-out-by text, but the import is still attempted. If the
						// import succeeds, the publish error is dropped. If it fails, both errors
						// are joined with the separator.
						if (file.IsCheckedOut() && !TryPublishDocument(file, ref publishError))
						{
							publishError += string.Format(ImportMessages.CheckedOutByFormat(), (object)file.GetCheckedOutBy());
						}

						if (!TryImportFile(file, ref importError))
						{
							info.Priority = -3;
							info.Tag = ImportMessages.OverwriteFailedText();
							info.Category = !string.IsNullOrEmpty(publishError) ? string.Concat(publishError, ImportMessages.Separator(), importError) : importError;
							info.Label = string.Empty;
							return false;
						}

						info.Priority = 2;
						info.Tag = ImportMessages.OverwrittenText();
						return true;
					case BufferingSettings.ExistingFileSettingsOptions.CreateNewFile:
						// With no prefix or suffix configured, CreateNewFile behaves like
						// DontOverwrite and skips the file with priority 20.
						if (!string.IsNullOrEmpty(newFilePrefix) || !string.IsNullOrEmpty(newFileSuffix))
						{
							if (file.Exists())
							{
								return true;
							}

							info.Priority = 1;
							info.Tag = isSimulation ? ImportMessages.WouldBeImportedText() : ImportMessages.ImportedText();
							return true;
						}

						info.Priority = 20;
						info.Tag = ImportMessages.SkippedExistingText();
						info.Category = string.Empty;
						info.Label = string.Empty;
						return false;
					case BufferingSettings.ExistingFileSettingsOptions.CreateNewVersion:
						// A new version needs major or minor versioning enabled. Otherwise the
						// file is skipped with the versioning-disabled tag further down.
						if (identity.IsVersioningEnabled() || identity.IsMinorVersioningEnabled())
						{
							if (!file.IsCheckedOut())
							{
								// The new-version tag is set only in async mode or when
								// FormatSource's method is not update. Otherwise info keeps
								// whatever tag it already had.
								if (isAsync || FormatSource.GetMethod() != ImportMessages.MethodUpdate())
								{
									info.Priority = 3;
									info.Tag = isSimulation ? ImportMessages.WouldBeNewVersionText() : ImportMessages.NewVersionText();
								}

								// Outside simulation, the file is checked out first when the
								// identity requires checkout. The result is then marked Recursive.
								if (!isSimulation && identity.IsCheckOutRequired())
								{
									CheckOutDocument(file);
								}

								result.Recursive = true;
								return true;
							}

							// From here on the file is already checked out, and
							// checkedOutUserOption decides between skipping, publishing over it,
							// or checking in with metadata.
							switch (checkedOutUserOption)
							{
							case BufferingSettings.CheckedOutUserOptions.LeaveAsIs:
								info.Priority = 20;
								info.Tag = ImportMessages.SkippedCheckedOutText();
								info.Category = string.Empty;
								info.Label = string.Empty;
								return false;
							case BufferingSettings.CheckedOutUserOptions.Overwrite:
								string overwriteError = string.Empty;

								if (isSimulation)
								{
									info.Priority = 2;
									info.Tag = ImportMessages.WouldBeOverwrittenCheckedOutText();
									return true;
								}

								if (TryPublishDocument(file, ref overwriteError))
								{
									info.Priority = 2;
									info.Tag = ImportMessages.OverwrittenCheckedOutText();
									return true;
								}

								info.Priority = -5;
								info.Tag = ImportMessages.PublishFailedText();
								info.Category = overwriteError;
								info.Label = string.Empty;
								return false;
							case BufferingSettings.CheckedOutUserOptions.CheckIn:
								if (isSimulation)
								{
									info.Priority = 3;
									info.Tag = ImportMessages.WouldBeNewVersionText();
									return true;
								}

								// Element 7 of the folder results is expanded for path tokens and
								// passed as metadata. An empty returned string means success.
								string checkInError = SetDocumentMetadata(file, ExpandPathTokens(sources[7].Value.ToString(), false));

								if (!string.IsNullOrEmpty(checkInError))
								{
									info.Priority = -4;
									info.Tag = ImportMessages.MetadataFailedText();
									info.Category = checkInError;
									info.Label = string.Empty;
									return false;
								}

								info.Priority = 3;
								info.Tag = ImportMessages.NewVersionText();
								return true;
							// An unrecognised option returns true without touching the tag or
							// priority.
							default:
								return true;
							}
						}

						info.Priority = 20;
						info.Tag = ImportMessages.VersioningDisabledText();
						info.Category = string.Empty;
						info.Label = string.Empty;
						return false;
					default:
						return true;
					}
				}

				// Update mode: a file that is not checked out is updated with priority 1.
				if (!file.IsCheckedOut())
				{
					info.Tag = isSimulation ? ImportMessages.WouldBeUpdatedText() : ImportMessages.UpdatedText();
					info.Priority = 1;
					return true;
				}

				switch (checkedOutUserOption)
				{
				case BufferingSettings.CheckedOutUserOptions.LeaveAsIs:
					info.Priority = 20;
					info.Tag = isSimulation ? ImportMessages.WouldBeSkippedCheckedOutText() : ImportMessages.SkippedCheckedOutUpdateText();
					info.Category = ImportMessages.CheckedOutReasonText();
					info.Label = string.Empty;
					return false;
				case BufferingSettings.CheckedOutUserOptions.Overwrite:
					string publishUpdateError = string.Empty;

					// As in the overwrite path above, this publish is skipped in simulation.
					if (isSimulation || TryPublishDocument(file, ref publishUpdateError))
					{
						info.Priority = 2;
						info.Tag = isSimulation ? ImportMessages.WouldBeOverwrittenCheckedOutText() : ImportMessages.OverwrittenCheckedOutText();
						return true;
					}

					info.Priority = -5;
					info.Tag = ImportMessages.PublishFailedText();
					info.Category = publishUpdateError;
					info.Label = string.Empty;
					return false;
				case BufferingSettings.CheckedOutUserOptions.CheckIn:
					// The priority is preset to 3 and replaced with -4 only if setting metadata
					// fails. In simulation no metadata call is made, so this case always succeeds.
					info.Priority = 3;
					string metadataError = isSimulation ? string.Empty : SetDocumentMetadata(file, ExpandPathTokens(sources[7].Value.ToString(), false));

					if (!string.IsNullOrEmpty(metadataError))
					{
						info.Priority = -4;
						info.Tag = ImportMessages.MetadataFailedText();
						info.Category = metadataError;
						info.Label = string.Empty;
						return false;
					}

					info.Tag = isSimulation ? ImportMessages.WouldBeUpdatedText() : ImportMessages.UpdatedText();
					return true;
				default:
					return true;
				}
			}

			// For folders, only update mode checks the target. A missing folder fails with
			// priority -2, and its category depends on whether the call is async. Every other
			// method returns true with the tag left unchanged.
			if (Method == ImportMessages.MethodUpdate())
			{
				if (folder.Exists())
				{
					info.Tag = isSimulation ? ImportMessages.WouldBeUpdatedText() : ImportMessages.UpdatedText();
					info.Priority = 2;
				}
				else
				{
					info.Tag = isSimulation ? ImportMessages.WouldFailNotFoundText() : ImportMessages.NotFoundText();
					info.Category = isAsync ? ImportMessages.FolderNotFoundText() : ImportMessages.TargetNotFoundText();
					info.Label = string.Empty;
					info.Priority = -2;
					return false;
				}
			}

			return true;
		}
	}
}
