/*
 * Decides whether folder items should be uploaded, converts a migration row into batch settings,
 * prepares the target library folder for each batch, and runs the import job. ReadRowIntoState
 * writes its results into the caller's FolderQuery. ImportLibraryLocation then reads Title, Folder
 * and MaxItems from that query, resolves and caches the target folder, creates missing subfolders,
 * and writes Options and Pattern back. Several fields are shared across calls and carry over from
 * one batch to the next: batch_top_folder, current_relative_directory, mapping_sets and
 * migration_handler. ProcessFolderItem returns true when an item may be uploaded, and logs the
 * reason whenever it returns false. RunMigrationJob runs the whole job.
 */
#region Using Directives
using System;
using System.IO;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.ProcessManagement;
using CallbackContracts;
using ContentModel;
using Export.Data;
#endregion
namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Validates a folder item and evaluates the metadata rule for it.
        /// </summary>
        /// <returns>true when the item may be uploaded</returns>
        private bool ProcessFolderItem(ContentItem item, string itemName, string itemPath, int index, bool canProcess)
        {
            // Holds the result. It starts false, so the method returns false if an exception
            // reaches the outer catch before any check has passed.
            bool errird = false;
            DataRow dr_part_item = null;
            ContentItem file_object_model = null;
            // Collects one log entry for this item. Size holds the row index here, not a byte
            // count.
            ItemInfo lm_info = new ItemInfo();

            int rowIndex = index;
            string name = itemName;
            string path = itemPath;
            try
            {
                // When canProcess is false, every check is skipped and the method returns true
                // through the else branch at the end.
                if (canProcess)
                {
                    file_object_model = item;
                    lm_info.Name = name;
                    lm_info.Description = file_object_model.GetFullQualifiedUrl();
                    lm_info.Size = index;

                    // First check, on the fully qualified URL. An invalid name is logged as
                    // skipped and reported through the five-argument ProcessFolderItem overload,
                    // and false is returned before any metadata work.
                    if (!IsValidFileName(file_object_model.GetFullQualifiedUrl()))
                    {
                        lm_info.Modified = System.DateTime.Now;
                        lm_info.Priority = -7;
                        lm_info.Category = ImportMessages.InvalidFileNameMessage();
                        // IsAlternateMode only selects which skipped-status text is written. The
                        // skip itself happens either way.
                        if ((IsAlternateMode))
                        {
                            lm_info.Tag = ImportMessages.AlternateSkippedStatus();
                        }
                        else
                        {
                            lm_info.Tag = ImportMessages.SkippedStatus();
                        }

                        WriteEntryLine(lm_info);
                        // Calls the overload that takes the row index, the location URL, the name,
                        // the item URL and the reason. This is a different method from the one
                        // being run.
                        ProcessFolderItem(rowIndex, file_object_model.GetFileLocation().GetFullQualifiedUrl(), name, file_object_model.GetFullQualifiedUrl(), lm_info.Category);
                        return false;
                    }

                    // Second check on the same URL. It follows the same skip path as the
                    // invalid-name check, with its own message and priority code.
                    if (!HasFileNamePart(file_object_model.GetFullQualifiedUrl()))
                    {
                        lm_info.Priority = -8;
                        lm_info.Modified = System.DateTime.Now;
                        if ((IsAlternateMode))
                        {
                            lm_info.Tag = ImportMessages.AlternateSkippedStatus();
                        }
                        else
                        {
                            lm_info.Tag = ImportMessages.SkippedStatus();
                        }
                        lm_info.Category = ImportMessages.InvalidFileNamePartMessage();

                        WriteEntryLine(lm_info);
                        ProcessFolderItem(rowIndex, file_object_model.GetFileLocation().GetFullQualifiedUrl(), name, file_object_model.GetFullQualifiedUrl(), lm_info.Category);
                        return false;
                    }
                    // With metadata rules switched off for the session, the item is accepted
                    // without evaluation (errird = true in the else branch).
                    if (FormatSource.CurrentSession.ApplyMetadataRules)
                    {
                        // Date tokens are resolved before the row is built, which lets the
                        // matching row and rule see the resolved values.
                        ResolveDateTokens(file_object_model, name);

                        // Without a metadata table, dr_part_item stays null and is passed to
                        // EvaluateMetadataRule as it is.
                        if (metadata_table != null)
                        {
                            /*convert to data row*/
                            dr_part_item = metadata_table.NewRow();
                            // NewRow only creates a row with the table's schema; it is not added
                            // to the table. SyncRowData copies into it the values of the row that
                            // FindMatchingRow locates by name, path and row index.
                            dr_part_item = SyncRowData(FindMatchingRow(name, path, rowIndex, true), dr_part_item, true);

                            // Except for bulk library runs, the DirectoryInfo values for the name
                            // overwrite the date and extension fields of the row. A failure there
                            // is only logged, and the row from SyncRowData is kept.
                            if (Method != ImportMessages.MethodBulkLibrary())
                            {
                                DirectoryInfo folderinfo = new DirectoryInfo(name);
                                try
                                {
                                    /* update library metadata */
                                    dr_part_item = FillFileRow(folderinfo.CreationTime, folderinfo.LastWriteTime, folderinfo.LastAccessTime, folderinfo.Extension, 0, folderinfo.Name, true, dr_part_item);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.FillFileRowName(), ImportMessages.ProcessFolderItemName(), ex.Message);
                                }
                            }
                        }

                        /* validate with metadata rule */
                        MetadataRuleValidationResult libmetarstatus = MetadataRuleValidationResult.ErrorOccurred;
                        // Receives the failure text from EvaluateMetadataRule. It is written to
                        // the log only in the ErrorOccurred case.
                        string errorMessage = string.Empty;

                        /* if the system validation status is true and
                            * metadataupdate file upload rule exists */
                        if (FormatSource.CurrentSession.ApplyMetadataRules && !string.IsNullOrEmpty(metadata_rule))
                        {
                            /* validates the metadata rule filter with data row*/
                            libmetarstatus = EvaluateMetadataRule(dr_part_item, true, out errorMessage);
                            // UploadWhenSatisfied chooses which result allows the upload. If it is
                            // true, only Satisfied uploads; if it is false, only None uploads.
                            // ErrorOccurred never uploads, and any other result leaves errird
                            // false. For example, with UploadWhenSatisfied false and a Satisfied
                            // result, the item is skipped.
                            if (libmetarstatus == MetadataRuleValidationResult.Satisfied)
                            {
                                if (FormatSource.UploadRules.UploadWhenSatisfied)
                                    errird = true;
                            }
                            else if (libmetarstatus == MetadataRuleValidationResult.None)
                            {
                                if (!FormatSource.UploadRules.UploadWhenSatisfied)
                                    errird = true;
                            }
                            else if (libmetarstatus == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                errird = false;
                            }
                        }
                        else
                        {
                            // When no rule text is configured, nothing is evaluated and the item
                            // is accepted.
                            errird = true;
                        }


                        // Only rejected items get here. An evaluation error is logged with the
                        // rule's own error text; any other rejection is logged as skipped by the
                        // configured rule.
                        if (!errird)
                        {
                            /* Write to log for skipped */
                            if (libmetarstatus == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                lm_info.Modified = System.DateTime.Now;
                                // The error text from EvaluateMetadataRule becomes the entry's
                                // Category and is also passed on to the overload call.
                                lm_info.Priority = -704;
                                lm_info.Tag = ImportMessages.MetadataRuleErrorStatus();
                                lm_info.Category = errorMessage;
                                WriteEntryLine(lm_info);
                                ProcessFolderItem(rowIndex, file_object_model.GetFileLocation().GetFullQualifiedUrl(), name, file_object_model.GetFullQualifiedUrl(), lm_info.Category);
                            }
                            else
                            {
                                //skipped due to validation configured
                                lm_info.Priority = 20;
                                // A rule-based skip is logged with a positive priority, unlike the
                                // negative codes used for name failures and rule errors.
                                lm_info.Modified = System.DateTime.Now;

                                if (FormatSource.CurrentSession.UseAlternateStatus)
                                {
                                    lm_info.Tag = ImportMessages.MetadataRuleSkippedStatus();
                                }
                                else
                                {
                                    lm_info.Tag = ImportMessages.MetadataRuleSkippedStatus();
                                }

                                WriteEntryLine(lm_info);
                                // A rule-based skip is reported through ProcessFileItem, whereas
                                // the other skip paths use the ProcessFolderItem overload.
                                ProcessFileItem(rowIndex, file_object_model.GetFileLocation().GetFullQualifiedUrl(), name, file_object_model.GetFullQualifiedUrl(), lm_info.Category);
                            }
                        }
                    }
                    else
                    {
                        errird = true;
                    }
                }
                else
                {
                    errird = true;
                }
            }
            catch (Exception ex)
            {
                // errird is set true only after the last call that can throw in each path, so an
                // exception always makes the method return false.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ProcessFolderItemName(), ImportMessages.ErrorPrefix(), ex.Message);
            }
            return errird;

        }


        /// <summary>
        /// Reads the configured row values into the batch state.
        /// </summary>
        /// <param name="dataobject">data of type DataRow containing the configured data</param>
        /// <param name="_bm">batch state to fill</param>
        /// <returns>returns true or false</returns>
        private bool ReadRowIntoState(DataRow dataobject, ref FolderQuery _bm)
        {
            // Ends up in bmo.IsRecursive. Upload and update runs set it from the update-option
            // column; folder runs copy it from keep_checked_out.
            var new_version = false;
            string filedatalink = string.Empty;
            string file_name = string.Empty;
            string src_path = string.Empty;
            string prefix_value = string.Empty;
            string suffix_value = string.Empty;
            string sort_value = string.Empty;
            string summary_value = string.Empty;

            /* default traversal options */
            FolderTraversalOption FolderTraversalMode = FolderTraversalOption.AllFilesAndFolders;
            // These are defaults. The traversal mode is overridden per method in the first block,
            // and the folder mode is changed only in the bulk library branch.
            FolderOption FolderUpdateOptions = FolderOption.UpdateTopFolderOnly;

            DataRow dr_migration = dataobject;
            FolderQuery bmo = null;
            // If the outer try fails, the method returns false without writing bmo. Each inner
            // block catches and logs its own exceptions, so after such a failure bmo still
            // receives whatever values were read.
            try
            {
                /*assign to local variable*/
                bmo = _bm;
                try
                {
                    // Both of these columns are optional. A missing column or a DBNull value
                    // leaves an empty string.
                    if (dr_migration.Table.Columns.Contains(ImportMessages.FileDataLinkColumn()))
                        filedatalink = (DBNull.Value.Equals(dr_migration[ImportMessages.FileDataLinkColumn()]) ? "" : dr_migration[ImportMessages.FileDataLinkColumn()].ToString());

                    if (dr_migration.Table.Columns.Contains(ImportMessages.FileNameColumn()))
                        file_name = (DBNull.Value.Equals(dr_migration[ImportMessages.FileNameColumn()]) ? "" : dr_migration[ImportMessages.FileNameColumn()].ToString());

                    // The file name is the only required value. If it is empty, the method logs,
                    // returns false and leaves the batch state untouched.
                    if (String.IsNullOrEmpty(file_name))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ImportMessages.EmptyFileNameMessage());
                        return false;
                    }
                    /*store the filedatalink value, as filedatalink contains file or directory path*/
                    src_path = filedatalink;

                    file_name = DecodeFileName(file_name);
                    // Trims whitespace and then every trailing '/'. For example, " Docs/Sub// "
                    // becomes "Docs/Sub".
                    file_name = file_name.Trim().TrimEnd(new char[] { '/' });

                    /* read the document update option value from the row; 
                     * if it equals to update version, then override the new version value */
                    if ((FormatSource.GetCurrentMethod() == ImportMessages.MethodUpload()) || (FormatSource.GetCurrentMethod() == ImportMessages.MethodUpdate()))
                    {
                        // This column is indexed without checking that it exists, so a missing
                        // column throws into the catch below, leaving new_version false and the
                        // default traversal. A DBNull value falls back to the default option.
                        // Either the option value or its description matches, ignoring case.
                        var docupdateoption = DBNull.Value.Equals(dr_migration[ImportMessages.DocumentUpdateOptionColumn()]) ? ImportMessages.DefaultUpdateOption() : dr_migration[ImportMessages.DocumentUpdateOptionColumn()].ToString();
                        if (string.Equals(docupdateoption, ImportMessages.UpdateVersionOption(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(docupdateoption, ImportMessages.UpdateVersionDescription(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            new_version = true;
                        }
                        else
                        {
                            new_version = false;
                        }
                        // In upload and update runs, the traversal mode comes from the row's
                        // traversal column, parsed by ParseTraversalOption.
                        FolderTraversalMode = ParseTraversalOption(dr_migration[ImportMessages.TraversalColumn()].ToString());
                    }
                    else if ((FormatSource.GetCurrentMethod() == ImportMessages.MethodFolderUpload()) || (FormatSource.GetCurrentMethod() == ImportMessages.MethodFolderImport()))
                    {
                        // Folder upload and folder import take both values from the exporter's
                        // fields instead of from the row.
                        new_version = keep_checked_out;
                        FolderTraversalMode = folder_traversal_mode;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ImportMessages.ReadSettingsError(), ex.Message);
                }


                /* file types will be like as following 
                * file_type|custom_value, resolved through the migration handler */
                try
                {
                    if ((FormatSource.GetCurrentMethod() != ImportMessages.MethodUpload()) || (FormatSource.GetCurrentMethod() != ImportMessages.MethodUpdate()))
                    {
                        // A name containing '|' is treated as filter_type|custom_value. For
                        // example, "pdf|Report" gives filter_type "pdf" and custom_ext "Report".
                        // Empty parts are dropped by the split.
                        if (file_name.IndexOf('|') != -1)
                        {
                            string custom_ext = string.Empty;
                            string filter_type = string.Empty;

                            string[] str_parts = null;
                            str_parts = file_name.Split(new char[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
                            if (str_parts.Length > 0)
                            {
                                filter_type = str_parts[0].Trim();
                                custom_ext = str_parts[1].Trim();

                                try
                                {
                                    // A new handler is built when mapping_sets is empty or has no
                                    // key equal to filter_type, ignoring culture case. The
                                    // previous handler is disposed first.
                                    if ((mapping_sets.Count == 0) || (!mapping_sets.Keys.Contains(filter_type, StringComparer.CurrentCultureIgnoreCase)))
                                    {
                                        if (migration_handler != null)
                                        {
                                            migration_handler.Dispose();
                                            migration_handler = null;
                                        }

                                        var loader = new PackageFileDataLoader(Credentials, EncryptPayload(), FormatSource.Settings.AuthenticationMode, request_encoding, null);
                                        migration_handler = new TaskPreparation.ContentMigrationHandler(filter_type, loader, null);
                                    }

                                    //apply the rule to file names.
                                    if (migration_handler != null)
                                    {
                                        // The resolved name replaces the raw "type|value" string.
                                        // An empty result is only logged, so an empty Folder is
                                        // still written to bmo.
                                        file_name = migration_handler.ResolveFileName(filter_type, custom_ext);

                                        if (string.IsNullOrEmpty(file_name))
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(),
                                                ImportMessages.RuleFileNamePrefix() + custom_ext + ImportMessages.RuleFileNameSuffix());
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Clears the handler after a failure. Later rows then skip
                                    // name resolution unless the condition above builds a new
                                    // handler.
                                    migration_handler = null;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ImportMessages.RuleApplyError(), ex.Message);
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ImportMessages.RuleParseError() + ex.Message);
                }

                try
                {
                    // Folder upload and folder import read the suffix, prefix, sort and summary
                    // columns. Each is optional and trimmed, and a missing or DBNull column gives
                    // an empty string.
                    if ((Method == ImportMessages.MethodFolderUpload()) || (Method == ImportMessages.MethodFolderImport()))
                    {
                        if ((dr_migration.Table.Columns.IndexOf(ImportMessages.SuffixColumn()) != -1))
                            suffix_value = DBNull.Value.Equals(dr_migration[ImportMessages.SuffixColumn()]) ? "" : dr_migration[ImportMessages.SuffixColumn()].ToString().Trim();
                        if ((dr_migration.Table.Columns.IndexOf(ImportMessages.PrefixColumn()) != -1))
                            prefix_value = DBNull.Value.Equals(dr_migration[ImportMessages.PrefixColumn()]) ? "" : dr_migration[ImportMessages.PrefixColumn()].ToString().Trim();
                        if ((dr_migration.Table.Columns.IndexOf(ImportMessages.SortFieldColumn()) != -1))
                            sort_value = DBNull.Value.Equals(dr_migration[ImportMessages.SortFieldColumn()]) ? "" : dr_migration[ImportMessages.SortFieldColumn()].ToString().Trim();
                        if ((dr_migration.Table.Columns.IndexOf(ImportMessages.SummaryColumn()) != -1))
                            summary_value = DBNull.Value.Equals(dr_migration[ImportMessages.SummaryColumn()]) ? "" : dr_migration[ImportMessages.SummaryColumn()].ToString().Trim();


                        /* checking the path ending 
                        * based on the path type 'file or directory' */
                        if (filedatalink.EndsWith(ImportMessages.AllItemsSuffix()))
                            filedatalink = filedatalink.Substring(0, filedatalink.LastIndexOf(ImportMessages.AllItemsMarker()) - 1);
                        else if (filedatalink.EndsWith(ImportMessages.FoldersOnlySuffix()))
                            filedatalink = filedatalink.Substring(0, filedatalink.LastIndexOf(ImportMessages.FoldersOnlyMarker()) - 1);
                        else if (filedatalink.EndsWith(ImportMessages.TopFolderSuffix()))
                            filedatalink = filedatalink.Substring(0, filedatalink.LastIndexOf(ImportMessages.TopFolderMarker()) - 1);

                        // The cleaned link is used both as the filter and, through filedatalink,
                        // as the title.
                        src_path = filedatalink;

                    }
                    else if (Method == ImportMessages.MethodBulkLibrary())
                    {
                        // Bulk library reads only the prefix, and unlike the folder branch it does
                        // not trim it.
                        if ((dr_migration.Table.Columns.IndexOf(ImportMessages.PrefixColumn()) != -1))
                            prefix_value = DBNull.Value.Equals(dr_migration[ImportMessages.PrefixColumn()]) ? "" : dr_migration[ImportMessages.PrefixColumn()].ToString();

                        /* checking the path ending 
                         * based on the path type 'file or directory' */
                        if (file_name.EndsWith(ImportMessages.AllFilesAndFoldersSuffix()))
                        {
                            FolderUpdateOptions = FolderOption.UpdateAllFilesAndFolders;
                            file_name = file_name.Substring(0, file_name.LastIndexOf(ImportMessages.AllItemsMarker()) - 1);
                        }
                        else if (file_name.EndsWith(ImportMessages.AllFoldersOnlySuffix()))
                        {
                            FolderUpdateOptions = FolderOption.UpdateAllFoldersOnly;
                            file_name = file_name.Substring(0, file_name.LastIndexOf(ImportMessages.FoldersOnlyMarker()) - 1);
                        }
                        else
                        {
                            FolderUpdateOptions = FolderOption.UpdateTopFolderOnly;
                        }

                        // In bulk library runs the source path is the cleaned name, not the link.
                        src_path = file_name;

                    }
                }
                catch (Exception ex)
                {
                    // A failure while reading the columns clears the prefix, suffix and sort
                    // values. The summary and paths keep whatever was read.
                    prefix_value = string.Empty;
                    suffix_value = string.Empty;
                    sort_value = string.Empty;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ImportMessages.ReadColumnsError(), ex.Message);
                }


            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ReadRowIntoStateName(), ex.Message);
                return false;
            }


            // FolderQuery is a reference type and bmo refers to the caller's object, so these
            // assignments reach the caller even though the ref parameter is never reassigned.
            bmo.Filter = src_path;
            bmo.Title = filedatalink;
            bmo.Folder = file_name;
            bmo.IsRecursive = new_version;
            bmo.Traversal = FolderTraversalMode;
            bmo.FolderMode = FolderUpdateOptions;
            bmo.SortField = sort_value;
            bmo.Prefix = prefix_value;
            bmo.Suffix = suffix_value;
            bmo.Summary = summary_value;

            return true;
        }


        /// <summary>
        /// Locates the library for the batch and creates missing parent folders.
        /// </summary>
        /// <returns>returns true or false</returns>
        private bool ImportLibraryLocation(ref FolderQuery _bm)
        {
            // Result of the call. It starts true, and each failure path sets it false; later steps
            // still run after a failure.
            bool rowerird = true;

            bool folder_renamed = false;

            int row_index = 0;
            string path = string.Empty;
            string lib_details_path = string.Empty;
            string conn_path = string.Empty;
            string folder_status_text = string.Empty;
            string replacement = string.Empty;
            string details_text = string.Empty;
            string progress_text = ImportMessages.ReadingLibraryMessage();

            ContentItem batch_folder = null;

            FolderQuery bmo = null;


            ItemInfo lm_info = new ItemInfo();

            try
            {
                bmo = _bm;
                // The row index comes from MaxItems, the local source path from Title, and the
                // target folder URL from Folder, as filled by ReadRowIntoState.
                row_index = bmo.MaxItems;
                path = bmo.Title;
                lib_details_path = bmo.Folder;

                try
                {
                    lm_info.Size = row_index;
                    lm_info.Name = path;
                    lm_info.Description = lib_details_path;
                    // The three conditions below decide whether to reload, comparing without case.
                    // Suppose the cached directory is ".../Lib". A target ".../Lib2" starts with
                    // it, is longer and has the same slash count, so it reloads. ".../Lib/Sub" has
                    // one more slash and reuses the cached folder, and ".../Other" fails the
                    // prefix test and reloads.
                    lm_info.Modified = System.DateTime.Now;

                    /* check if the top folder is null or lib_details_path does not start with previous batch relative directory information, 
                     * then reload the library.*/
                    if ((batch_top_folder == null) || (!lib_details_path.StartsWith(current_relative_directory, StringComparison.InvariantCultureIgnoreCase)) ||
                        (lib_details_path.StartsWith(current_relative_directory, StringComparison.InvariantCultureIgnoreCase) &&
                        ((current_relative_directory.Length != lib_details_path.Length) && (lib_details_path.Count(slash => Object.Equals(slash, '/'))
                        == current_relative_directory.Count(slash => Object.Equals(slash, '/'))))))
                    {
                        PackageFileDataLoader file_pkg = new PackageFileDataLoader(Credentials, EncryptPayload(),
                            (SPAuthenticationMode)Timeout, request_encoding, null);
                        file_pkg.UseCamlSpecialChars(false);
                        data_loader = file_pkg;

                        // The busy flag is raised only while the library is being reloaded. It is
                        // cleared again after the reload block.
                        TaskRunnerEventSource.SetBusy(true);
                        if (Method != ImportMessages.MethodBulkLibrary())
                        {
                            ReportProgress(progress_text, 0L, UIUpdateState.Migration);
                        }
                        else
                        {
                            // Bulk library runs report progress by row, one before the current row
                            // index; the other methods report zero.
                            ReportProgress(progress_text, (row_index - 1), UIUpdateState.Updating);
                        }
                        string status_message = string.Empty;
                        // If GetFolder returns null, nothing below runs, and batch_top_folder
                        // keeps whatever value it had before this call.
                        library_folder = file_pkg.GetFolder(lib_details_path, ref status_message, null);
                        if (library_folder != null)
                        {
                            library_folder.SetHeader(Header);
                            library_folder.LoadProperties();
                            library_folder.SetTraversal(FormatSource.Options.TraversalMode);

                            try
                            {
                                // The handler is built for the folder's site. If building it
                                // fails, the handler is left null, and LoadAudiences still runs
                                // from the finally block.
                                migration_handler = new TaskPreparation.ContentMigrationHandler(library_folder.GetSiteUrl(), file_pkg, library_folder);
                            }
                            catch (Exception ex)
                            {
                                migration_handler = null;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.ImportLibraryLocationName(), ImportMessages.HandlerInitError(), ex.Message);
                            }
                            finally
                            {
                                LoadAudiences();
                            }

                            /* clean final folder list */
                            library_folder.ClearFolders();
                            library_folder.SetLoaded(true);

                            relative_directory_list = new List<string>();
                            current_library_urls = new List<string>();
                            library_relative_directories = new List<string>();
                            library_urls = new List<string>();

                            // FindFolder may return null for the target path, which leads to the
                            // failure branch below.
                            batch_top_folder = library_folder.FindFolder(lib_details_path);
                        }
                    }

                    TaskRunnerEventSource.SetBusy(false);
                }
                catch (Exception ex)
                {
                    // Keeps the exception text so that the failure entry below can report it
                    // instead of the generic not-found message.
                    details_text = ex.Message;

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.LibraryConnectName(),
                        ImportMessages.LibraryConnectError(), lib_details_path, ex.Message);
                }

                // The row fails when no top folder is known. For folder upload, upload and bulk
                // library runs it also fails when the top folder has zero items. Every failure of
                // this kind logs the same six failed library activities.
                if ((batch_top_folder == null) || ((batch_top_folder != null) &&
                    (Method == ImportMessages.MethodFolderUpload() || Method == ImportMessages.MethodUpload() || Method == ImportMessages.MethodBulkLibrary())
                    && batch_top_folder.GetItemCount() == 0))
                {
                    if (string.IsNullOrEmpty(details_text))
                        details_text = ImportMessages.LibraryNotFoundMessage();
                    lm_info.Priority = -700;
                    lm_info.Category = details_text;
                    lm_info.Tag = ImportMessages.FailedStatus();

                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, lib_details_path, ImportMessages.FailedActivityStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, lib_details_path, ImportMessages.FailedActivityStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, lib_details_path, ImportMessages.FailedActivityStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, lib_details_path, ImportMessages.FailedActivityStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, lib_details_path, ImportMessages.FailedActivityStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, lib_details_path, ImportMessages.FailedActivityStatus());

                    WriteEntryLine(lm_info);
                    rowerird = false;
                }
                else
                {
                    // This setup runs only the first time a top folder URL is seen: date and time
                    // formats, the root check, permissions, and a MappingSet keyed by the URL.
                    // Later batches in the same folder skip it.
                    if (!mapping_sets.ContainsKey(batch_top_folder.GetFullQualifiedUrl()))
                    {
                        batch_top_folder.SetDateFormat(date_format);
                        batch_top_folder.SetTimeFormat(time_format);
                        batch_top_folder.SetDateTimeKind(System.DateTimeKind.Local);

                        if (migration_handler != null)
                        {
                            // Without a handler, replacement stays empty, so the folder is marked
                            // as the library root only if its URL compares equal to empty.
                            replacement = migration_handler.ResolveLibraryUrl(batch_top_folder.GetWeb().GetSiteUrl());
                        }

                        //checking whether the current folder is the library root
                        if (batch_top_folder.GetFullQualifiedUrl().Equals(replacement, StringComparison.InvariantCultureIgnoreCase))
                        {
                            batch_top_folder.SetIsRootLibrary(true);
                        }
                        else
                        {
                            batch_top_folder.SetIsRootLibrary(false);
                        }

                        has_manage_permissions = HasManagePermissions();

                        MappingSet mapping_set = new MappingSet(batch_top_folder, UploadSettings, FormatSource.Options, source_path, "", "");
                        mapping_sets.Add(batch_top_folder.GetFullQualifiedUrl(), mapping_set);
                    }

                    // Builds the target's relative path. When the hierarchy type equals the path
                    // separator, the site URL is stripped from the front. Otherwise, for a folder
                    // URL F, a target F + "/X/Y" and a server-relative URL R, the result is R +
                    // "/X/Y".
                    if (string.Equals(batch_top_folder.GetHierarchyType(), ImportMessages.PathSeparator(),
                        StringComparison.InvariantCultureIgnoreCase))
                    {
                        new_rel_path = lib_details_path.Substring(batch_top_folder.GetWeb().GetSiteUrl().Length);
                    }
                    else
                    {
                        var spl_hier = batch_top_folder.GetFullQualifiedUrl();
                        new_rel_path = batch_top_folder.GetServerRelativeUrl() + lib_details_path.Substring(spl_hier.Length);
                    }

                    /* if ends with '/' then trim it*/
                    if (new_rel_path.EndsWith(ImportMessages.PathSeparator()))
                        new_rel_path = new_rel_path.Substring(0, new_rel_path.LastIndexOf(ImportMessages.PathSeparator()));

                    /* creates the missing sub-folders below the library folder */
                    if (Method != ImportMessages.MethodBulkLibrary() && !string.Equals(lib_details_path, batch_top_folder.GetFullQualifiedUrl(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Subfolders are resolved only outside bulk library runs, and only when
                        // the target is below the top folder rather than the top folder itself.
                        subfolder = batch_top_folder.GetSubFolder(new_rel_path);
                        subfolder.SetDateTimeFormat(date_format + ImportMessages.DateTimeSeparator() + time_format);
                        lm_info.Name = path;

                        if (!subfolder.Exists())
                        {
                            // Missing folders are created only when the folder settings allow it.
                            // Otherwise the row fails in the else branch.
                            if (FormatSource.FolderSettings.CreateMissingFolders)
                            {
                                int sub_index = 1;
                                bool is_file = false;

                                // Removes the top folder URL from the target, matched literally
                                // and ignoring case, and splits the rest into segments. For R +
                                // "/X/Y", the segments are X and Y and the starting prefix is R,
                                // so the loop builds R/X and then R/X/Y.
                                string folder_name = Regex.Replace(lib_details_path.Trim(), Regex.Escape(batch_top_folder.GetFullQualifiedUrl()), string.Empty, RegexOptions.IgnoreCase);
                                string[] folders = folder_name.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                                string sub_Relative_Url = new_rel_path.Substring(0, new_rel_path.IndexOf(folder_name));

                                ContentItem temp_folder_details = null;

                                temp_folder_details = batch_top_folder.GetRootFolder();

                                foreach (string fil in folders)
                                {
                                    // The last segment is flagged as a file when the local source
                                    // path is an existing file.
                                    if (sub_index == folders.Count() && File.Exists(path))
                                    {
                                        is_file = true;
                                    }

                                    // BuildFolderName may change the segment's name and reports
                                    // this through folder_renamed and folder_status_text.
                                    string sub_folder_name = BuildFolderName(path, fil, string.Empty, true, null, ref folder_renamed, ref folder_status_text);

                                    sub_Relative_Url = sub_Relative_Url + ImportMessages.PathSeparator() + sub_folder_name;

                                    subfolder = batch_top_folder.GetSubFolder(sub_Relative_Url);

                                    // Packs the request for ImportItem: the parent folder in
                                    // Options, the library in Body, the folder to create in
                                    // Request, and the row index in StatusCode.
                                    ResponseState metadata_update_info = new ResponseState();
                                    metadata_update_info.Title = path;
                                    metadata_update_info.Message = path;
                                    metadata_update_info.Options = temp_folder_details;
                                    metadata_update_info.Body = batch_top_folder;
                                    metadata_update_info.Request = subfolder;
                                    metadata_update_info.StatusCode = row_index;
                                    metadata_update_info.HasBody = is_file;
                                    metadata_update_info.IsComplete = true;
                                    metadata_update_info.IsSuccess = false;


                                    // A failed segment is logged and the row is marked failed, but
                                    // the loop continues. The next segment is built onto the same
                                    // URL, under the last parent that succeeded.
                                    if (!ImportItem(metadata_update_info))
                                    {
                                        lm_info.Priority = -22;
                                        lm_info.Category = ImportMessages.SubFolderCreateFailed();
                                        lm_info.Tag = ImportMessages.SubFolderFailedStatus();
                                        UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, batch_top_folder.GetFullQualifiedUrl(), new_rel_path);
                                        subfolder.Dispose();
                                        subfolder = null;
                                        WriteEntryLine(lm_info);
                                        rowerird = false;
                                    }
                                    else
                                    {
                                        temp_folder_details = subfolder;
                                        // After a success, the created folder becomes the parent,
                                        // and its RelativeUrl becomes the base for the next
                                        // segment, so a renamed folder carries over into its
                                        // children.
                                        sub_Relative_Url = subfolder.RelativeUrl;
                                    }

                                    sub_index = sub_index + 1;
                                }
                            }
                            else
                            {
                                lm_info.Priority = -23;
                                lm_info.Category = ImportMessages.UploadProcessFailed();
                                lm_info.Tag = ImportMessages.SubFolderFailedStatus();
                                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, batch_top_folder.GetFullQualifiedUrl(), new_rel_path);
                                // The subfolder is released and nulled so that the connection step
                                // below falls back instead of using it.
                                subfolder.Dispose();
                                subfolder = null;
                                WriteEntryLine(lm_info);
                                rowerird = false;
                            }
                        }
                    }

                    if (Method != ImportMessages.MethodBulkLibrary())
                    {
                        // conn_path defaults to the target's relative path. A target below the top
                        // folder whose local source is a directory uses the resolved subfolder if
                        // there is one. Any other case uses the library's root folder.
                        conn_path = GetRelativePath(batch_top_folder, lib_details_path);

                        if (!string.Equals(batch_top_folder.GetFullQualifiedUrl().Trim(), lib_details_path.Trim(), StringComparison.InvariantCultureIgnoreCase) &&
                            Directory.Exists(path))
                        {
                            if (subfolder != null)
                            {
                                conn_path = subfolder.RelativeUrl;
                                batch_folder = subfolder;
                            }
                        }
                        else
                        {
                            if (batch_top_folder != null)
                                batch_folder = batch_top_folder.GetRootFolder();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                lm_info.Priority = -700;
                lm_info.Category = ex.Message;
                lm_info.Tag = ImportMessages.FailedStatus();

                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, lib_details_path, ImportMessages.FailedActivityStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, lib_details_path, ImportMessages.FailedActivityStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, lib_details_path, ImportMessages.FailedActivityStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, lib_details_path, ImportMessages.FailedActivityStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, lib_details_path, ImportMessages.FailedActivityStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, lib_details_path, ImportMessages.FailedActivityStatus());

                WriteEntryLine(lm_info);
                rowerird = false;
            }

            // Failures are reported once more per row. For bulk library runs with no top folder,
            // the last path segment is dropped first, so ".../Lib/Doc" is reported as ".../Lib".
            if (!rowerird)
            {
                /* for bulk library upload the parent path is reported instead of the library url */
                if (batch_top_folder == null)
                {
                    if (Method == ImportMessages.MethodBulkLibrary())
                    {
                        lib_details_path = lib_details_path.Substring(0, lib_details_path.LastIndexOf('/'));
                    }
                    ProcessPathItem(row_index, path, lib_details_path, ImportMessages.UploadProcessFailed());
                }
                else
                {
                    ProcessPathItem(row_index, path, batch_top_folder.GetFullQualifiedUrl(), ImportMessages.UploadProcessFailed());
                }
            }

            if (Method != ImportMessages.MethodBulkLibrary())
            {
                // Outside bulk library runs the path is registered even when the row failed.
                RegisterLibraryPath(lib_details_path);
            }

            // Saves the directory that the next call's reload test compares against: the top
            // folder URL if one is known, otherwise the raw target path.
            if (batch_top_folder == null)
            {
                current_relative_directory = lib_details_path;
            }
            else
            {
                current_relative_directory = batch_top_folder.GetFullQualifiedUrl();
            }

            // Hands the folder and connection path back to the caller. Both stay null and empty
            // for bulk library runs and for early failures.
            bmo.Options = batch_folder;
            bmo.Pattern = conn_path;
            return rowerird;
        }


        /// <summary>
        /// Runs the import job and reports the final state.
        /// </summary>
        private void RunMigrationJob()
        {
            try
            {
                // The job runs only when the exporter reports both ready and complete; otherwise
                // the missing task is logged.
                if (IsReady() && IsComplete())
                {
                    try
                    {
                        // Bulk library runs only report progress before RunImport; every other
                        // method first processes its import entries.
                        if (Method == ImportMessages.MethodBulkLibrary())
                        {
                            ReportProgress(ImportMessages.UpdatingMessage(), 0L, UIUpdateState.Updating);
                        }
                        else
                        {
                            ProcessImportEntries();
                        }
                        RunImport();
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.RunMigrationJobName(), ImportMessages.JobErrorPrefix(), ex.Message);
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.RunMigrationJobName(), ImportMessages.NoTaskMessage(), ImportMessages.NoDataMessage());
                }
                // The busy flag is cleared, and for methods other than bulk library a completion
                // message is reported, whether or not the job actually ran.
                TaskRunnerEventSource.SetBusy(false);
                if (Method != ImportMessages.MethodBulkLibrary())
                {
                    if ((IsAlternateMode))
                    {
                        ReportProgress(ImportMessages.AlternateCompletedMessage(), 0L, UIUpdateState.Migration);
                    }
                    else
                    {
                        ReportProgress(ImportMessages.CompletedMessage(), 0L, UIUpdateState.Migration);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ModuleName(), ImportMessages.RunMigrationJobName(), ex.Message);
            }
            // Execute is called after all logging and reporting, outside the try, so its
            // exceptions reach the caller.
            Execute();
        }

        #region -- Helper Methods --
        /// <summary>
        /// Registers the library row for the given path once.
        /// </summary>
        /// <param name="preview_url"></param>
        private void RegisterLibraryPath(string preview_url)
        {
            Metrics um;
            IEnumerable<Metrics> l;

            // MatchesLabel on this filter is the predicate that selects library rows for
            // preview_url.
            LabelFilter filter = new LabelFilter();

            um = null;

            // registered_libraries holds the labels already handled, compared without case, so
            // each path is registered at most once.
            filter.Label = preview_url;

            /*relative url for top library 
            * or the first time encountered library.*/
            if (!registered_libraries.Contains(filter.Label, StringComparer.InvariantCultureIgnoreCase))
            {
                /* search for the library row based on the path */
                IEnumerable<Metrics> library_row = library_rows.Cast<Metrics>();
                Func<Metrics, bool> condition = filter.MatchesLabel;
                l = library_row.Where(condition);
                // When no row matches, the label is not recorded, and a later call for the same
                // path searches again.
                if (l.Count() > 0)
                {
                    um = l.First();
                    registered_libraries.Add(filter.Label);
                    // The registry key is the top folder URL when one is cached, so it can differ
                    // from the label added to registered_libraries.
                    if (batch_top_folder == null)
                    {
                        library_registry.Register(filter.Label, um);
                    }
                    else
                    {
                        library_registry.Register(batch_top_folder.GetFullQualifiedUrl(), um);
                    }
                }
            }
        }
        #endregion
    }
}
