/*
 * Runs one import task for the host task runner and records what happened along the way.
 * ValidateTaskSettings copies an ImportJob's source, destination, column-mapping, permission and
 * naming-rule settings into the class's fields, calls RunMigrationJob, and turns the resulting
 * m_ExportResult into a RunTaskResult. While the job runs, it shares retry and progress state with
 * this class through CanContinue, UpdateRetryCounter and the progress properties. Activity is kept
 * in two forms. One is a DataSet of task-level and per-library checks, saved as XML into the
 * Header folder. The other is a set of delimited text logs, each opened by a Create or Write
 * method and released by the matching Close method.
 */
using System;
using System.Data;
using System.Xml;
using System.Text;
using System.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.DocKIT;
using Contracts;
using Export.Data;


namespace App.Importing
{
    using Pelvera.Windows.Application.Text;
    using Pelvera.DocKIT.Controls;
    using Pelvera.Dockit.Importing.Model;
    using Pelvera.Dockit.Importing.ProcessManagement;

    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        private bool IsAlwaysTrue()
        {
            return true;
        }

        /// <summary>
        /// Checks only the base name of the path, which is the text after the last '/' with its
        /// final extension removed. The name is rejected when it starts or ends with
        /// ImportMessages.InvalidNameEdge() or contains any character from invalidCharacters. For
        /// "docs/report.v1.docx", the name tested is "report.v1".
        /// </summary>
        private bool IsValidFileName(string filePath)
        {

            string fileName = filePath;
            char[] invalidCharacters = new char[] { '"', '#', '%', '&', '*', ':', '<', '>', '?', '/', '{', '|', '}', '~', '\\' };

            // Only '/' counts as a separator here. A backslash in the path stays in the name and
            // fails the invalid-character test. When '/' is the last character, as in "docs/", the
            // whole string is kept, and its '/' then fails that same test.
            int separatorIndex = filePath.LastIndexOf('/');
            if (separatorIndex != -1 && ((separatorIndex + 1) != filePath.Length))
            {
                fileName = filePath.Substring(separatorIndex + 1);
            }

            // Only the last dot is treated as the extension start, so "a.b.c" is tested as "a.b".
            // A name without a dot is tested whole.
            int extensionIndex = fileName.LastIndexOf('.');
            if (extensionIndex != -1)
            {
                fileName = fileName.Substring(0, extensionIndex);
            }

            if (fileName.StartsWith(ImportMessages.InvalidNameEdge()))
            {
                return false;
            }

            if (fileName.EndsWith(ImportMessages.InvalidNameEdge()))
            {
                return false;
            }

            if (fileName.IndexOfAny(invalidCharacters) != -1)
            {
                return false;
            }
            return true;
        }

        private bool HasFileNamePart(string filePath)
        {
            string fileName = string.Empty;
            int separatorIndex = filePath.LastIndexOf('/');
            if (separatorIndex != -1 && ((separatorIndex + 1) != filePath.Length))
            {
                fileName = filePath.Substring(separatorIndex + 1);
            }

            return true;

        }

        /// <summary>
        /// Loads the task's settings into fields, runs the job and maps its outcome to a
        /// RunTaskResult. The result starts as CouldntContinue. It changes only after
        /// RunMigrationJob returns and m_ExportResult has been matched. Failures while loading
        /// settings are logged and do not stop the run, except a failure of the cast to ImportJob
        /// or of the steps before the settings block.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(TaskBase taskBase)
        {
            // Address is set to the task name before anything else, so it holds that name even if
            // the rest of the method fails.
            Address = taskBase.GetTaskName();
            RunTaskResult taskResult = RunTaskResult.CouldntContinue;

            try
            {
                // A direct cast throws for any TaskBase that is not an ImportJob. The outer catch
                // then logs the error and returns CouldntContinue without running the job.
                m_ImportSettings = (ImportJob)taskBase;

                #region "Enabling Logs"

                // Event-source setup and the pre-run checks sit in their own try block. A failure
                // there is only logged, and loading goes on.
                try
                {

                    TaskRunnerEventSource.SetEnabled(true);
                    TaskRunnerEventSource.WriteEvent(ImportMessages.ComponentRunStart(), string.Empty, string.Empty, 0, 0, string.Empty, string.Empty, string.Empty, string.Empty);
                    TaskPreparation.PreRunChecks.Initialize();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog
                        (
                            ImportMessages.ComponentName(),
                            ImportMessages.CatchAllException(),
                            new object[] { taskBase.GetTaskName(), ex.Message }
                        );
                }

                #endregion "Enabling Logs"

                TaskRunnerEventSource.WriteEvent(ImportMessages.LoadSourceDetails(), string.Empty, string.Empty, 0, 0, string.Empty, string.Empty, string.Empty, string.Empty);

                // The Header folder is created before the job runs. SaveActivityXml later writes
                // the activity XML into it.
                if (!Directory.Exists(Header))
                {
                    Directory.CreateDirectory(Header);
                }

                if (m_PrefixMethod)
                {
                    Method = Method.StartsWith(ImportMessages.MethodPrefix()) ? m_ImportSettings.GetJobKind() : ImportMessages.MethodPrefix() + m_ImportSettings.GetJobKind();

                    m_ImportSettings.PrefixApplied = true;
                }

                // Most settings sections are loaded in separate try blocks. A broken section is
                // logged, and the fields it would fill keep whatever values they already had.
                try
                {
                    if (m_ImportSettings != null)
                    {
                        try
                        {
                            m_ProductSettings = ProductGlobalSettings.Load();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadApplicationOptions(), ex.Message }
                                );

                        }

                        try
                        {
                            m_TaskType = m_ImportSettings.GetTaskType();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadTaskType(), ex.Message }
                                );

                        }

                        try
                        {
                            if (m_ImportSettings.OfficeDocuments != null)
                            {
                                m_OfficeDocumentExtensions = m_ImportSettings.OfficeDocuments.ExtensionList;
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadOfficeDocuments(), ex.Message }
                                );

                        }

                        try
                        {
                            if (m_ImportSettings.DestinationSettings != null)
                            {
                                m_DestinationSiteAddress = m_ImportSettings.DestinationSettings.DestinationSiteAddress;
                                m_DestinationLibraryName = m_ImportSettings.DestinationSettings.DestinationLibraryName;
                                m_DestinationPath = m_ImportSettings.DestinationSettings.DestinationPath;
                                m_DestinationUserName = m_ImportSettings.DestinationSettings.DestinationSiteUserName;
                                m_DestinationPassword = m_ImportSettings.DestinationSettings.DestinationSitePassword;
                                m_DestinationDomain = m_ImportSettings.DestinationSettings.DestinationSiteDomain;
                                m_AuthenticationType = m_ImportSettings.DestinationSettings.DestinationSiteAuthenticationType;
                                // The stored buffering setting is converted through
                                // ParseBufferingOption rather than copied as it stands.
                                m_BufferingOption = ParseBufferingOption(m_ImportSettings.DestinationSettings.BufferingOption);
                                m_TimeOut = m_ImportSettings.DestinationSettings.TimeOut;
                                // A timeout of zero or less leaves m_HasTimeOut false. The stored
                                // m_TimeOut is still kept.
                                m_HasTimeOut = m_TimeOut > 0;

                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadDestinationDetails(), ex.Message }
                                );

                        }

                        if (m_ImportSettings.SourceSettings != null)
                        {
                            // The source folder and traversal mode are read only for the two
                            // subfolder job kinds. Other kinds leave m_SourceFolder and
                            // m_FolderTraversal unchanged.
                            if (m_ImportSettings.GetJobKind() == ImportMessages.AllSubFolders() || m_ImportSettings.GetJobKind() == ImportMessages.SelectSubFolders())
                            {
                                m_SourceFolder = m_ImportSettings.SourceSettings.SourceFolder;

                                // The flags are tested in a fixed order, and the first true one
                                // wins. If FoldersOnly and AllFilesAndFolders are both set, the
                                // result is FoldersOnly. If none is set, the mode is FilesOnly.
                                if (m_ImportSettings.SourceSettings.FoldersOnly)
                                {
                                    m_FolderTraversal = FolderTraversalOption.FoldersOnly;
                                }
                                else if (m_ImportSettings.SourceSettings.TopLevelFilesOnly)
                                {
                                    m_FolderTraversal = FolderTraversalOption.TopLevelFilesOnly;
                                }
                                else if (m_ImportSettings.SourceSettings.AllFilesAndFolders)
                                {
                                    m_FolderTraversal = FolderTraversalOption.AllFilesAndFolders;
                                }
                                else if (m_ImportSettings.SourceSettings.NoTraversal)
                                {
                                    m_FolderTraversal = FolderTraversalOption.None;
                                }
                                else
                                {
                                    m_FolderTraversal = FolderTraversalOption.FilesOnly;
                                }
                            }


                            // The document limit is read for every job kind. A value of zero or
                            // less means no limit, because m_HasDocumentLimit stays false.
                            m_MaximumNumberOfDocuments = m_ImportSettings.SourceSettings.MaximumNumberOfDocuments;
                            m_HasDocumentLimit = m_MaximumNumberOfDocuments > 0;
                        }
                        // The column-mapping block has no try of its own. An exception here goes
                        // to the catch after the settings block, which skips every load that
                        // follows, but RunMigrationJob still runs.
                        if (m_ImportSettings.ColumnMapping != null)
                        {

                            // A mapping template is loaded only for the UseMappingTemplate option.
                            // The mapping list and the AddContentType flag are copied whatever the
                            // option is.
                            if (m_ImportSettings.ColumnMapping.MappingOption == ColumnMappingOptions.UseMappingTemplate)
                            {
                                m_MappingSettings = MappingSettings.Load(m_ImportSettings.ColumnMapping.MappingTemplate);
                            }
                            m_MappingList = m_ImportSettings.ColumnMapping.MappingList;
                            m_AddContentType = m_ImportSettings.ColumnMapping.AddContentType;
                        }

                        try
                        {
                            // The three permission files are loaded in separate blocks, each with
                            // its own pair of flags passed to Load. A null result or a missing
                            // PermissionsMapping leaves the related field unchanged.
                            if (m_ImportSettings.PermissionSettings != null)
                            {
                                PermissionsMappingSettings domainsMapping = PermissionsMappingSettings.Load(m_ImportSettings.PermissionSettings.DomainsMappingFile, false, true);
                                if (domainsMapping != null && domainsMapping.PermissionsMapping != null)
                                {
                                    m_DomainsList = domainsMapping.PermissionsMapping.DomainsList;
                                }
                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.PermissionsMappingDomains(), ex.Message }
                                );

                        }

                        try
                        {
                            if (m_ImportSettings.PermissionSettings != null)
                            {
                                PermissionsMappingSettings usersMapping = PermissionsMappingSettings.Load(m_ImportSettings.PermissionSettings.UsersMappingFile, true, false);
                                if (usersMapping != null && usersMapping.PermissionsMapping != null)
                                {
                                    permissionMappingFile = usersMapping.PermissionsMapping.UsersList;
                                }
                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.PermissionsMappingUsers(), ex.Message }
                                );

                        }

                        try
                        {
                            if (m_ImportSettings.PermissionSettings != null)
                            {
                                PermissionsMappingSettings permissionLevelsMapping = PermissionsMappingSettings.Load(m_ImportSettings.PermissionSettings.PermissionsMappingFile, false, false);
                                if (permissionLevelsMapping != null && permissionLevelsMapping.PermissionsMapping != null)
                                {
                                    permissionMappingGroup = permissionLevelsMapping.PermissionsMapping.PermissionsList;
                                    // The create list is read through a MappingBase cast of the
                                    // loaded permission-levels mapping.
                                    permissionMappingGroupCreateList = ((MappingBase)permissionLevelsMapping).GetCreateList();
                                }

                                // m_ApplyPermissions is copied in the same try block as the
                                // permission-levels load. If that load throws, the flag keeps its
                                // earlier value.
                                m_ApplyPermissions = m_ImportSettings.PermissionSettings.ApplyPermissions;
                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.PermissionsMappingPermissionLevels(), ex.Message }
                                );

                        }

                        try
                        {
                            // A blank or whitespace-only naming rule is skipped. A rule that
                            // FileNameValidator.Parse rejects, by returning null, is kept as
                            // quoted text with the invalid-rule suffix, so it can be reported.
                            if (!string.IsNullOrEmpty(m_ImportSettings.DestinationSettings.NamingRule.Trim()))
                            {
                                FileNameValidator fileNameValidator = new FileNameValidator();
                                m_DestinationNamingRule = fileNameValidator.Parse(m_ImportSettings.DestinationSettings.NamingRule);
                                if (m_DestinationNamingRule == null)
                                {
                                    // m_HasInvalidNamingRule is shared by the destination and
                                    // source rules and is only ever set to true here. An invalid
                                    // rule on either side is enough to set it.
                                    m_HasInvalidNamingRule = true;
                                    m_DestinationNamingRuleText = StringFormat.Quotes(m_ImportSettings.DestinationSettings.NamingRule.Trim()) + ImportMessages.InvalidNamingRuleSuffix();
                                }
                                else
                                {
                                    m_DestinationNamingRuleText = m_ImportSettings.DestinationSettings.NamingRule.Trim();

                                }

                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadDestinationNamingRule(), ex.Message }
                                );

                        }


                        try
                        {
                            // This step works the same way as the destination rule, but it fills
                            // the source naming-rule fields.
                            if (!string.IsNullOrEmpty(m_ImportSettings.SourceSettings.NamingRule.Trim()))
                            {
                                FileNameValidator fileNameValidator = new FileNameValidator();
                                m_SourceNamingRule = fileNameValidator.Parse(m_ImportSettings.SourceSettings.NamingRule);
                                if (m_SourceNamingRule == null)
                                {
                                    m_HasInvalidNamingRule = true;
                                    m_SourceNamingRuleText = StringFormat.Quotes(m_ImportSettings.SourceSettings.NamingRule.Trim()) + ImportMessages.InvalidNamingRuleSuffix();
                                }
                                else
                                {
                                    m_SourceNamingRuleText = m_ImportSettings.SourceSettings.NamingRule.Trim();
                                }
                            }

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.SettingsLoadException(),
                                    new object[] { ImportMessages.CantLoadSourceNamingRule(), ex.Message }
                                );

                        }


                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog
                           (
                               ImportMessages.ComponentName(),
                               ImportMessages.SettingsLoadException(),
                               new object[] { ImportMessages.CantOpenTaskXML(), ImportMessages.TaskSettingsMissing() }
                           );
                    }
                }

                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog
                        (
                            ImportMessages.ComponentName(),
                            ImportMessages.SettingsLoadException(),
                            new object[] { ImportMessages.CantOpenTaskXML(), ex.Message }
                        );
                }

                // The job runs whenever the cast succeeded, even if some settings failed to load
                // and were only logged.
                RunMigrationJob();

                // The raw export result is written to the error log before it is mapped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                   (
                       ImportMessages.ComponentName(),
                       ImportMessages.CatchAllException(),
                       m_ExportResult.ToString()
                   );

                // Complete, CouldntContinue, None, InCompleteByEvalLimit and
                // InCompleteByCancellation each have a mapping. Any other ExportResult leaves
                // taskResult at CouldntContinue.
                if (m_ExportResult == ExportResult.Complete)
                {
                    taskResult = RunTaskResult.Complete;
                }

                else if (m_ExportResult == ExportResult.CouldntContinue || m_ExportResult == ExportResult.None)
                {
                    taskResult = RunTaskResult.CouldntContinue;
                }
                else if (m_ExportResult == ExportResult.InCompleteByEvalLimit)
                {
                    taskResult = RunTaskResult.CompleteByEvalLimit;
                }
                else if (m_ExportResult == ExportResult.InCompleteByCancellation)
                {
                    taskResult = RunTaskResult.CompleteByCancellation;
                }

                // Progress is forced to 100 once the job returns, whatever the result.
                m_ProgressPercentage = 100;
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                   (
                       ImportMessages.ComponentName(),
                       ImportMessages.CatchAllException(),
                       new object[] { taskBase.GetTaskName(), ex.Message }
                   );

            }

            // The final result is logged on every path, including after a caught failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog
                (
                    ImportMessages.ComponentName(),
                    ImportMessages.CatchAllException(),
                    taskResult.ToString()
                );

            return taskResult;
        }


        /// <summary>
        /// This is null until CreateActivitySchema has built the set.
        /// </summary>
        public DataSet ActivityDataSet
        {
            get { return m_ActivityDataSet; }

        }

        /// <summary>
        /// Adds string columns with an empty expression, so their values are stored rather than
        /// computed. MappingType decides how WriteXml writes each column: Attribute columns become
        /// XML attributes, and Hidden columns are left out.
        /// </summary>
        private static void AddColumns(DataTable table, MappingType mappingType, params string[] columnNames)
        {
            foreach (string columnName in columnNames)
            {
                table.Columns.Add(new DataColumn(columnName, typeof(string), string.Empty, mappingType));
            }
        }

        /// <summary>
        /// Builds the activity DataSet with four tables. The task table holds one row of check
        /// results. The library table holds one row per library, keyed by name. The
        /// unmatched-column and failed-location tables hold any number of rows per library, each
        /// linked to its library row by name.
        /// </summary>
        private void CreateActivitySchema()
        {
            m_ActivityDataSet = new DataSet(ImportMessages.ActivityDataSetName());

            m_TaskActivityTable = new DataTable(ImportMessages.TaskActivityTableName());
            AddColumns(m_TaskActivityTable, MappingType.Attribute,
                ImportMessages.BatchFileExistColumn(),
                ImportMessages.MetadataFileExistColumn(),
                ImportMessages.PathFieldCheckColumn(),
                ImportMessages.PathFieldValidateColumn(),
                ImportMessages.DestinationPathFieldCheckColumn(),
                ImportMessages.DestinationPathFieldValidateColumn(),
                ImportMessages.ReadMetadataFieldsColumn(),
                ImportMessages.NamingRulesAssociatedColumn());

            m_LibraryActivityTable = new DataTable(ImportMessages.LibraryActivityTableName());
            AddColumns(m_LibraryActivityTable, MappingType.Attribute,
                ImportMessages.LibraryNameColumn(),
                ImportMessages.LibraryAccessibilityColumn(),
                ImportMessages.LibrarySettingsReadColumn(),
                ImportMessages.LibraryColumnsReadColumn(),
                ImportMessages.LibraryContentTypeReadColumn(),
                ImportMessages.LibraryMetadataSystemDateColumn(),
                ImportMessages.LibraryMetadataSystemUserColumn(),
                ImportMessages.LibraryColumnUnmatchStatusColumn(),
                ImportMessages.LibraryFailedLocationStatusColumn());

            // The library-name column in the two child tables is Hidden. It is written out only
            // through nesting under the library row, not as a value of its own.
            m_ColumnUnmatchTable = new DataTable(ImportMessages.ColumnUnmatchTableName());
            AddColumns(m_ColumnUnmatchTable, MappingType.Hidden, ImportMessages.LibraryNameColumn());
            AddColumns(m_ColumnUnmatchTable, MappingType.Attribute, ImportMessages.UnmatchedColumnColumn());

            m_FailedLocationTable = new DataTable(ImportMessages.FailedLocationTableName());
            AddColumns(m_FailedLocationTable, MappingType.Hidden, ImportMessages.LibraryNameColumn());
            AddColumns(m_FailedLocationTable, MappingType.Attribute, ImportMessages.FailedLocationColumn());

            m_ActivityDataSet.Tables.Add(m_TaskActivityTable);
            m_ActivityDataSet.Tables.Add(m_LibraryActivityTable);
            m_ActivityDataSet.Tables.Add(m_ColumnUnmatchTable);
            m_ActivityDataSet.Tables.Add(m_FailedLocationTable);

            // Making the library name the primary key lets Rows.Find look a library up by name. It
            // also makes the names unique, so adding a second row with the same name throws.
            DataColumn libraryKey = m_LibraryActivityTable.Columns[ImportMessages.LibraryNameColumn()];
            m_LibraryActivityTable.PrimaryKey = new DataColumn[] { libraryKey };

            // Nested relations make WriteXml write each child row inside its library's element.
            // Adding the relations to the set also adds a foreign-key constraint, so a child row
            // whose library name has no row in the library table is rejected.
            DataRelation unmatchRelation = new DataRelation(ImportMessages.ColumnUnmatchRelationName(), libraryKey, m_ColumnUnmatchTable.Columns[ImportMessages.LibraryNameColumn()]);
            unmatchRelation.Nested = true;
            DataRelation failedLocationRelation = new DataRelation(ImportMessages.FailedLocationRelationName(), libraryKey, m_FailedLocationTable.Columns[ImportMessages.LibraryNameColumn()]);
            failedLocationRelation.Nested = true;

            m_ActivityDataSet.Relations.Add(unmatchRelation);
            m_ActivityDataSet.Relations.Add(failedLocationRelation);
        }

        /// <summary>
        /// Commits pending row changes only when activity tracking is on. The DataSet-level
        /// AcceptChanges covers every table in the set, including the unmatched-column table.
        /// </summary>
        private void AcceptAllChanges()
        {
            if (m_TrackActivity)
            {
                m_TaskActivityTable.AcceptChanges();
                m_LibraryActivityTable.AcceptChanges();
                m_FailedLocationTable.AcceptChanges();
                m_ActivityDataSet.AcceptChanges();
            }
        }

        /// <summary>
        /// Writes the whole activity DataSet as UTF-16 XML to the Header folder. It does nothing
        /// when tracking is off, and a write failure is only logged.
        /// </summary>
        private void SaveActivityXml()
        {
            if (!m_TrackActivity)
            {
                return;
            }

            XmlTextWriter activityWriter = null;
            try
            {
                // The file name is appended to Header by plain concatenation, with no separator
                // added.
                activityWriter = new XmlTextWriter(Header + ImportMessages.ActivityXmlFileName(), Encoding.Unicode);
                m_ActivityDataSet.WriteXml(activityWriter);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                    (
                        ImportMessages.ComponentName(),
                        ImportMessages.SaveActivityException(),
                        ex.Message
                    );
            }
            finally
            {
                // Flush and Close run in finally, so the file is released even when WriteXml
                // throws.
                if (activityWriter != null)
                {
                    activityWriter.Flush();
                    activityWriter.Close();
                }
            }
        }

        /// <summary>
        /// Stores one check result in the single task-activity row. The activity type chooses the
        /// column. Nothing happens when tracking is off or the schema has not been built.
        /// </summary>
        public void UpdateTaskActivity(TaskActivityType activityName, string activity)
        {
            if (!m_TrackActivity || m_TaskActivityTable == null)
            {
                return;
            }

            try
            {
                DataRow activityRow;
                // The row is created on the first call, and every later call writes into the same
                // row.
                if (m_TaskActivityTable.Rows.Count == 0)
                {
                    activityRow = m_TaskActivityTable.NewRow();
                    m_TaskActivityTable.Rows.Add(activityRow);
                }
                else
                {
                    activityRow = m_TaskActivityTable.Rows[0];
                }

                string columnName = null;
                switch (activityName)
                {
                    case TaskActivityType.DoesMetadataFileExist:
                        columnName = ImportMessages.MetadataFileExistColumn();
                        break;
                    case TaskActivityType.DoesBatchFileExist:
                        columnName = ImportMessages.BatchFileExistColumn();
                        break;
                    case TaskActivityType.PathFieldCheck:
                        columnName = ImportMessages.PathFieldCheckColumn();
                        break;
                    case TaskActivityType.PathFieldValidate:
                        columnName = ImportMessages.PathFieldValidateColumn();
                        break;
                    case TaskActivityType.DestinationPathFieldCheck:
                        columnName = ImportMessages.DestinationPathFieldCheckColumn();
                        break;
                    case TaskActivityType.DestinationPathFieldValidate:
                        columnName = ImportMessages.DestinationPathFieldValidateColumn();
                        break;
                    case TaskActivityType.ReadMetadataFields:
                        columnName = ImportMessages.ReadMetadataFieldsColumn();
                        break;
                    case TaskActivityType.IsNamingRulesAssociated:
                        columnName = ImportMessages.NamingRulesAssociatedColumn();
                        break;
                    // An unknown activity type is logged, and no column is changed. The row is
                    // still committed below.
                    default:
                        ErrorLog.ActiveErrorLogWriter.WriteToLog
                            (
                                ImportMessages.ComponentName(),
                                ImportMessages.UpdateTaskActivityException(),
                                ImportMessages.UnknownActivity()
                            );
                        break;
                }

                if (columnName != null)
                {
                    activityRow[columnName] = activity;
                }

                // Committing right away keeps the row in the Unchanged state, so no pending edits
                // build up between calls.
                activityRow.AcceptChanges();
                m_TaskActivityTable.AcceptChanges();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                    (
                        ImportMessages.ComponentName(),
                        ImportMessages.UpdateTaskActivityException(),
                        ex.Message
                    );
            }
            finally
            {
                AcceptAllChanges();
            }
        }

        /// <summary>
        /// Appends one row of library name and value, in column order, to a child table. A failed
        /// add, such as a constraint violation, is logged with the caller's message, and the table
        /// is committed either way.
        /// </summary>
        private void AddLibraryActivityRow(DataTable activityTable, string libraryName, string activityValue, string failureMessage)
        {
            try
            {
                if (activityTable != null)
                {
                    activityTable.Rows.Add(new object[] { libraryName, activityValue });
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                    (
                        ImportMessages.ComponentName(),
                        ImportMessages.UpdateLibraryActivityException(),
                        new object[] { failureMessage, ex.Message }
                    );
            }
            finally
            {
                if (activityTable != null)
                {
                    activityTable.AcceptChanges();
                }
            }
        }

        /// <summary>
        /// Records one library-level activity. Unmatched columns and failed locations are appended
        /// as new child rows, so one library can have many of them. Every other type sets one
        /// column of that library's single row in the library table.
        /// </summary>
        public void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue)
        {
            if (!m_TrackActivity)
            {
                return;
            }

            if (activityName == TaskLibraryActivityType.LibraryColumnUnMatch)
            {
                AddLibraryActivityRow(m_ColumnUnmatchTable, libraryName, activityValue, ImportMessages.CantAddUnmatchedColumn());
            }
            else if (activityName == TaskLibraryActivityType.LibraryFailedLocation)
            {
                AddLibraryActivityRow(m_FailedLocationTable, libraryName, activityValue, ImportMessages.CantAddFailedLocation());
            }
            else if (m_LibraryActivityTable != null)
            {
                try
                {
                    // Find uses the library-name primary key. The first activity for a library
                    // creates its row, and later activities update that same row.
                    DataRow libraryRow = m_LibraryActivityTable.Rows.Find(libraryName);
                    if (libraryRow == null)
                    {
                        libraryRow = m_LibraryActivityTable.NewRow();
                        libraryRow[ImportMessages.LibraryNameColumn()] = libraryName;
                        m_LibraryActivityTable.Rows.Add(libraryRow);
                    }

                    string columnName = null;
                    switch (activityName)
                    {
                        case TaskLibraryActivityType.LibraryAccessbility:
                            columnName = ImportMessages.LibraryAccessibilityColumn();
                            break;
                        case TaskLibraryActivityType.LibrarySettingsRead:
                            columnName = ImportMessages.LibrarySettingsReadColumn();
                            break;
                        case TaskLibraryActivityType.LibraryColumnsRead:
                            columnName = ImportMessages.LibraryColumnsReadColumn();
                            break;
                        case TaskLibraryActivityType.LibraryContentTypeRead:
                            columnName = ImportMessages.LibraryContentTypeReadColumn();
                            break;
                        case TaskLibraryActivityType.LibraryMetadataSystemDate:
                            columnName = ImportMessages.LibraryMetadataSystemDateColumn();
                            break;
                        case TaskLibraryActivityType.LibraryMetadataSystemUser:
                            columnName = ImportMessages.LibraryMetadataSystemUserColumn();
                            break;
                        case TaskLibraryActivityType.LibraryColumnUnMatchStatus:
                            columnName = ImportMessages.LibraryColumnUnmatchStatusColumn();
                            break;
                        case TaskLibraryActivityType.LibraryFailedLocationStatus:
                            columnName = ImportMessages.LibraryFailedLocationStatusColumn();
                            break;
                        default:
                            ErrorLog.ActiveErrorLogWriter.WriteToLog
                                (
                                    ImportMessages.ComponentName(),
                                    ImportMessages.UpdateLibraryActivityException(),
                                    ImportMessages.UnknownActivity()
                                );
                            break;
                    }

                    if (columnName != null)
                    {
                        // An unknown activity type leaves columnName null. The row is then created
                        // if needed, but none of its columns are set.
                        libraryRow[columnName] = activityValue;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog
                        (
                            ImportMessages.ComponentName(),
                            ImportMessages.UpdateLibraryActivityException(),
                            new object[] { ImportMessages.CantUpdateLibraryActivity(), ex.Message }
                        );
                }
                finally
                {
                    // The library table is committed even when the update failed, so a partly
                    // filled new row stays in the table.
                    m_LibraryActivityTable.AcceptChanges();
                }
            }

            AcceptAllChanges();
        }

        /// <summary>
        /// This is the event source that ValidateTaskSettings enables and writes progress events
        /// to.
        /// </summary>
        public ImportSettings TaskRunnerEventSource
        {
            get { return m_EventSource; }
        }

        /// <summary>
        /// Sets up the activity log locations and opens the main activity log and its snapshot log.
        /// Each log gets a header row of eleven quoted column names. It returns true when both are
        /// written and false after any failure, which is also logged.
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool isCreated = false;
            try
            {

                m_ActivityLogPath = activityLogPath;
                // The internal folder and the Header folder are built by plain concatenation onto
                // activityLogPath, with no separator added. Header set here is the folder that
                // ValidateTaskSettings creates.
                m_InternalMaintenceFolder = activityLogPath + ImportMessages.InternalFolderName();
                Header = activityLogPath + ImportMessages.ActivityFolderName();
                if (!Directory.Exists(m_InternalMaintenceFolder))
                    Directory.CreateDirectory(m_InternalMaintenceFolder);

                // The column separator comes from m_RegistryManager. An empty value falls back to
                // ImportMessages.DefaultListSeparator().
                string NL = m_RegistryManager.GetListSeparator();
                if (NL == String.Empty)
                    NL = ImportMessages.DefaultListSeparator();

                // The file is opened with append set to false, so an existing log is overwritten.
                // It is written as UTF-16.
                m_ActivityLogWriter = new StreamWriter(m_InternalMaintenceFolder + ImportMessages.ActivityLogFileName(), false, Encoding.Unicode);
                m_ActivityLogWriter.WriteLine(
                    StringFormat.DoubleQuotes(ImportMessages.ActionHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ImportingHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ExportingHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ItemNameHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ExtensionHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.PathHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.MetadataPathHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.MoreInfoHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.DateTimeHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.NoteHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.StatusHeader()));
                m_ActivityLogWriter.Flush();

                // The snapshot log gets the same header row as the main activity log.
                m_ActivityLogSnapWriter = new StreamWriter(m_InternalMaintenceFolder + ImportMessages.SnapshotLogFileName(), false, Encoding.Unicode);
                m_ActivityLogSnapWriter.WriteLine(
                    StringFormat.DoubleQuotes(ImportMessages.ActionHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ImportingHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ExportingHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ItemNameHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.ExtensionHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.PathHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.MetadataPathHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.MoreInfoHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.DateTimeHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.NoteHeader()) + NL + StringFormat.DoubleQuotes(ImportMessages.StatusHeader()));
                m_ActivityLogSnapWriter.Flush();
                isCreated = true;
            }

            catch (Exception ex)
            {
                // If the failure happens after the first writer has opened, that writer stays
                // assigned. CloseTaskActivityPersistance or CloseActivityWriter releases it.
                isCreated = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                    (
                        string.Empty,
                        string.Empty,
                        ex.Message
                    );

            }
            return isCreated;
        }

        /// <summary>
        /// Opens the metadata log in the given folder, creating the folder if needed, and writes a
        /// six-column header joined with m_Separator rather than the separator from the registry.
        /// It returns false and logs the error if anything fails.
        /// </summary>
        public bool WriteMetadataHeader(string _activityLogPath)
        {

            bool isCreated = false;
            try
            {
                if (!Directory.Exists(_activityLogPath))
                    Directory.CreateDirectory(_activityLogPath);


                m_DetailLogWriter = new StreamWriter(_activityLogPath + ImportMessages.MetadataLogFileName(), false, Encoding.Unicode);

                m_DetailLogWriter.WriteLine(
                    StringFormat.DoubleQuotes(ImportMessages.ActionHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.ExportingHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.ItemNameHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.MetadataPathHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.MoreInfoHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.DateTimeHeader()));


                m_DetailLogWriter.Flush();
                isCreated = true;
            }

            catch (Exception ex)
            {
                isCreated = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog
                    (
                        ImportMessages.ComponentName(),
                        ImportMessages.InitializeException(),
                        ex.Message
                    );

            }
            return isCreated;
        }

        /// <summary>
        /// Opens the activity report in the given folder, overwriting any earlier file, and writes
        /// a four-column header joined with m_Separator. Unlike the other header writers, it
        /// reports failure only through the error log.
        /// </summary>
        private void WriteLogHeader(string _ActiviyLogRepPath)
        {
            string logFolder = string.Empty;

            try
            {

                logFolder = _ActiviyLogRepPath;
                if (!Directory.Exists(logFolder))
                    Directory.CreateDirectory(logFolder);

                m_ActivityLogRepWriter = new StreamWriter(logFolder + ImportMessages.ActivityReportFileName(), false, Encoding.Unicode);

                m_ActivityLogRepWriter.WriteLine(
                    StringFormat.DoubleQuotes(ImportMessages.ActionHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.SourceHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.ExportingHeader()) + m_Separator + StringFormat.DoubleQuotes(ImportMessages.ItemNameHeader()));


                m_ActivityLogRepWriter.Flush();
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ComponentName(), ImportMessages.InitializeLogException(), ex.Message);
            }
        }

        /// <summary>
        /// Flushes and closes both the activity log and the snapshot log, then clears the fields.
        /// Repeat calls do nothing, and the method always returns true.
        /// </summary>
        public bool CloseTaskActivityPersistance()
        {
            if (m_ActivityLogWriter != null)
            {
                m_ActivityLogWriter.Flush();
                m_ActivityLogWriter.Close();
                m_ActivityLogWriter.Dispose();
                m_ActivityLogWriter = null;
            }

            if (m_ActivityLogSnapWriter != null)
            {
                m_ActivityLogSnapWriter.Flush();
                m_ActivityLogSnapWriter.Close();
                m_ActivityLogSnapWriter.Dispose();
                m_ActivityLogSnapWriter = null;
            }

            return true;
        }

        /// <summary>
        /// Closes only the main activity log. The snapshot writer stays open until
        /// CloseTaskActivityPersistance runs.
        /// </summary>
        public bool CloseActivityWriter()
        {
            if (m_ActivityLogWriter != null)
            {
                m_ActivityLogWriter.Flush();
                m_ActivityLogWriter.Close();
                m_ActivityLogWriter.Dispose();
                m_ActivityLogWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Releases the writer opened by WriteMetadataHeader and clears the field, so a second call
        /// does nothing.
        /// </summary>
        public bool CloseMetadataWriter()
        {
            if (m_DetailLogWriter != null)
            {
                m_DetailLogWriter.Flush();
                m_DetailLogWriter.Close();
                m_DetailLogWriter.Dispose();
                m_DetailLogWriter = null;
            }

            return true;
        }

        /// <summary>
        /// Releases the report writer opened by WriteLogHeader. Unlike the other close methods, it
        /// catches and logs any failure.
        /// </summary>
        private void CloseLogWriter()
        {
            try
            {
                if (m_ActivityLogRepWriter != null)
                {
                    m_ActivityLogRepWriter.Flush();
                    m_ActivityLogRepWriter.Close();
                    m_ActivityLogRepWriter.Dispose();
                    m_ActivityLogRepWriter = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ComponentName(), ImportMessages.CloseLogException(), ex.Message);
            }
        }


        /// <summary>
        /// Returns false only when the current error number equals m_AutoThrottled and the retry
        /// counter has reached 1000. With a counter of 999 it still returns true, and any other
        /// error number always returns true.
        /// </summary>
        public bool CanContinue
        {
            get
            {
                if (m_AutoThrottled == _ErrorNumber)
                {
                    if (m_AutoThrottleRetryCounter >= 1000)
                    {
                        return false;
                    }
                    return true;
                }
                else
                {
                    return true;
                }
            }
        }
        /// <summary>
        /// Advances or resets the throttle retry count that CanContinue reads. The counter goes up
        /// only when the current error is one of the four listed codes and also equals
        /// m_AutoThrottled. Any other error resets it to 0, so only an unbroken run of the same
        /// code can reach the limit.
        /// </summary>
        public void UpdateRetryCounter()
        {
            if (_ErrorNumber == -704 || _ErrorNumber == -703 || _ErrorNumber == -702 || _ErrorNumber == -700)
            {
                if (m_AutoThrottled == _ErrorNumber)
                {
                    m_AutoThrottleRetryCounter++;
                }
                else
                {
                    m_AutoThrottleRetryCounter = 0;
                }
            }
            else
            {
                m_AutoThrottleRetryCounter = 0;
            }
        }


        /// <summary>
        /// Reports the value of m_MostSuccess.
        /// </summary>
        public bool IsTaskSoftCancelSignaled
        {
            get
            {
                return m_MostSuccess;
            }
        }

        /// <summary>
        /// The value is stored in m_TimeTaken. ProgressValue's setter divides by it, so it should
        /// be set before progress values arrive.
        /// </summary>
        public double ProgressMaximum
        {
            get { return m_TimeTaken; }
            set { m_TimeTaken = value; }
        }

        /// <summary>
        /// Setting a value recomputes m_ProgressPercentage from the value and ProgressMaximum.
        /// </summary>
        public double ProgressValue
        {
            get { return m_ProgressValue; }
            set
            {
                m_ProgressValue = value;
                try
                {
                    // The ratio is rounded to two decimals and then scaled. With a value of 30 and
                    // a maximum of 120, 0.25 becomes 25. A negative value, a value above the
                    // maximum, or a maximum of zero or less gives 100.
                    if (ProgressValue >= 0 && ProgressValue <= ProgressMaximum && ProgressMaximum > 0)
                    {
                        m_ProgressPercentage = (int)(System.Math.Round(ProgressValue / ProgressMaximum, 2) * 100);
                    }
                    else
                    {
                        m_ProgressPercentage = 100;
                    }
                }
                catch (System.Exception)
                {
                    // If the calculation throws, the percentage falls back to 0.
                    m_ProgressPercentage = 0;
                }
            }
        }
    }
}
