/*
 * Runs an export task: it reads a source sheet or CSV one page at a time, turns each row's URL
 * into a SharePoint site, list, folder or item, and hands that object to enumerators, a recursive
 * site walker and buffered worker stages. The constructor builds the worker stages and two
 * DataSets. CreateTaskActivityPersistance creates the log writers and the shared
 * DefaultLibraryName folder that the logging helpers and RunTaskAsync use. RunTaskAsync copies the
 * settings and runs the row loop, which ends by draining the workers, moving session files and
 * saving both DataSets as XML. It then maps the shared exportResult and errorCount to a task
 * result. Counters, caches and sessions sit in fields that helpers receiving this instance update
 * concurrently, so updates go through Interlocked or concurrent collections.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using ExcelExport;
using FileSystem;
using FormatHelper;
using Metrics;
using SessionContext;
using ObjectKind = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType;
using SourceProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider;
using AuthMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;
using SPBaseType = Pelvera.SharePoint.Core.SPBaseType;
using MetadataKind = Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType;
using SiteOption = Pelvera.SPListX.Exporting.Model.SiteOptions.ExportSiteOption;
using SearchKind = Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType;
using TaskResult = Pelvera.SPListX.RunTaskResult;
using TaskBase = Pelvera.SPListX.TaskBase;

namespace ExportTasks
{
    public partial class SharePointListExporter : ServerConnectionBase, ITaskRunner
    {
        /// <summary>
        /// Takes connection details for the base class, the export data root and the window that
        /// web-login prompts are parented to; the TLS and certificate arguments are not read in
        /// this constructor body. Fields get defaults first, then settings are loaded, then the
        /// worker count, worker stages and tables are built from those settings.
        /// </summary>
        public SharePointListExporter(string sourceLoginName, string sourceSiteUrl, string sourceClientEncryptedPassword, ICredentials credentials, AuthMode sourceAuthenticationMode, bool disableSSL, bool useClientCertificate, string certificatePath, string exportData, System.Windows.Forms.Form parentForm)
            : base(sourceLoginName, sourceSiteUrl, sourceClientEncryptedPassword, credentials, sourceAuthenticationMode)
        {

            // Sessions are keyed by their temporary file path; FlushSessionsAsync later looks up
            // the destination for that same key in sourceSiteUrlToProxySiteUrl.
            openSessions = new ConcurrentDictionary<string, global::MetadataFileWriters.ExportSession>();
            // One resolution cache per source row index; ExportItemsAsync adds an entry for each
            // index it visits.
            pageCaches = new ConcurrentDictionary<int, ResolutionCaches>();
            sourceDomain = string.Empty;
            // Provisional value only: ConfigureWorkerCount replaces it once settings are loaded,
            // for example with 1 when multi-core use is off.
            workerCount = Environment.ProcessorCount * 2;
            // Both name-length limits are placeholders that RunTaskAsync overwrites from the file
            // and folder options before any export starts.
            maxFileNameLength = 15;
            maxFolderNameLength = 15;
            sourceSiteUrlToProxySiteUrl = new ConcurrentDictionary<string, string>();
            // The run starts as Complete. EnumerateItemsAsync and ProcessSiteAsync overwrite it
            // after each object they handle, and RunTaskAsync sets Incomplete when any error was
            // counted.
            exportResult = ExportResult.Complete;
            csvReader = new SheetReaders.CsvFileReader();
            sheetReader = new SheetReaders.OpenXmlSheetReader();
            runnerEventSource = new RunnerEventSource();
            counters = new ExportCounters();
            transferStatistics = new TransferStatistics();
            throttleLimiter = new ThrottleLimiter();

            // ExportDataFolder is static, so this assignment changes the export data root for
            // every instance in the process, not just this one.
            ExportDataFolder = exportData;
            base.ownerForm = parentForm;
            // Settings are loaded from the site URL and list name held by the base class, so the
            // base constructor's values must already be set; the same object is published as
            // TaskSettings.
            base.settings = Pelvera.SPListX.Exporting.Model.TaskSettings.Load(base.SiteUrl, base.ListName);
            TaskSettings = base.settings;

            // Must follow the settings load because it reads settings.UseMultiCore; with no
            // settings it falls back to one worker.
            ConfigureWorkerCount();

            // Worker stages are created before the tables, and each stage that takes this instance
            // can reach the tables later through the internal properties.
            CreateProcessors();
            BuildMetadataTables();
            BuildResultTables();
        }


        /// <summary>
        /// Creates the five pipeline stages that the export helpers reach through the internal
        /// properties. FinishProcessingAsync later completes the service worker, export worker,
        /// export handler and action processor in a fixed order.
        /// </summary>
        private void CreateProcessors()
        {
            exportHandler = new BufferedExportHandler(StringTable.ReadText285(), 1, 1);
            actionProcessor = new ActionProcessor(new ExportJob(this), StringTable.DecodeAt34244Len54(), 1, 1);
            exportWorker = new BufferedExportWorker(this, StringTable.ReadText342());
            serviceWorker = new ServiceDataWorker(this, StringTable.ReadText245());
            recordProcessor = new RecordBufferProcessor(this, StringTable.DecodeAt31514Len60());
        }

        /// <summary>
        /// Pipeline stages set once by CreateProcessors; they are not replaced during a run.
        /// </summary>
        BufferedExportHandler exportHandler;
        ActionProcessor actionProcessor;
        BufferedExportWorker exportWorker;
        ServiceDataWorker serviceWorker;
        RecordBufferProcessor recordProcessor;

        /// <summary>
        /// Builds the result DataSet that SaveResultXml writes at the end of a run: a summary table
        /// and a per-list table. Nearly all columns are attribute-mapped, so each row becomes one
        /// XML element whose values are attributes. If construction throws, the error is logged and
        /// the fields may stay null or half built; SaveResultXml then fails and logs its own error.
        /// </summary>
        internal void BuildResultTables()
        {
            try
            {
                resultDataSet = new DataSet(StringTable.ReadTextAt10788Length30());
                resultSummaryTable = new DataTable(StringTable.ReadTextAt9684Length34());
                // The empty expression string means an ordinary stored column, not a computed one.
                resultSummaryTable.Columns.Add(new DataColumn(StringTable.ReadTextAt28896Length38(), typeof(int), "", MappingType.Attribute));
                resultSummaryTable.Columns.Add(new DataColumn(StringTable.ReadTextAt28146Length36(), typeof(string), "", MappingType.Attribute));
                resultSummaryTable.Columns.Add(new DataColumn(StringTable.ReadTextAt16066Length40(), typeof(string), "", MappingType.Attribute));
                resultSummaryTable.Columns.Add(new DataColumn(StringTable.ReadTextAt26768Length24(), typeof(string), "", MappingType.Attribute));
                resultSummaryTable.Columns.Add(new DataColumn(StringTable.ReadTextAt20190Length26(), typeof(string), "", MappingType.Attribute));


                resultListTable = new DataTable(StringTable.ReadTextAt10788Length40());
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt21362Length22(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt20Length12(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt20064Length22(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt24660Length36(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt208Length24(), typeof(string), "", MappingType.Attribute));

                // The only element-mapped column. It holds a list of view information objects, so
                // WriteXml writes it as a child element rather than an attribute.
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt23042Length30(), typeof(System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ListViewInformation>), "", MappingType.Element));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt17132Length18(), typeof(double), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt12572Length24(), typeof(double), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt4158Length20(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt21118Length36(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt20618Length26(), typeof(int), "", MappingType.Attribute));
                // The column name comes from the same StringTable accessor that
                // CreateDatabaseAsync passes as its database key argument.
                resultListTable.Columns.Add(new DataColumn(StringTable.DatabaseKey(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt20288Length38(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt19806Length34(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt13032Length40(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt18616Length24(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt34794Length28(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt5132Length32(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt16926Length24(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt16682Length22(), typeof(int), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt10352Length14(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt11200Length26(), typeof(string), "", MappingType.Attribute));
                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt9550Length24(), typeof(int), "", MappingType.Attribute));

                resultListTable.Columns.Add(new DataColumn(StringTable.ReadTextAt15832Length32(), typeof(string), "", MappingType.Attribute));


                // Tables are added summary first, then the list table, and WriteXml emits them in
                // that order.
                resultDataSet.Tables.Add(resultSummaryTable);
                resultDataSet.Tables.Add(resultListTable);

            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ReadTextAt14458Length66(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds the metadata DataSet: one list table keyed by a single column, and four child
        /// tables tied to it by nested relations. WriteXml then writes each child row inside its
        /// parent list element. Because the relations create constraints, a child row whose parent
        /// key has no matching list row is rejected, and a second list row with an existing key
        /// fails the primary key. Construction errors are logged and swallowed, leaving
        /// SaveMetadataXml to fail on its own.
        /// </summary>
        internal void BuildMetadataTables()
        {
            try
            {
                metadataDataSet = new DataSet(StringTable.DecodeAt13130Len30());
                listMetadataTable = new DataTable(StringTable.ReadText366());
                // This column is the parent key that the primary key and all four relations use.
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt566Len8(), typeof(string), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt12286Len32(), typeof(bool), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt34298Len46(), typeof(bool), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt26184Len32(), typeof(bool), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt32540Len42(), typeof(bool), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt9246Len44(), typeof(string), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt30464Len52(), typeof(string), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt686Len16(), typeof(int), "", MappingType.Attribute));
                listMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt7544Len34(), typeof(bool), "", MappingType.Attribute));


                viewMetadataTable = new DataTable(StringTable.DecodeAt7018Len22());
                // The parent-key column in the view, column and flag tables is Hidden, so it links
                // rows to their list but is not written to the XML.
                viewMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt7206Len16(), typeof(string), "", MappingType.Hidden));
                viewMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt566Len8(), typeof(string), "", MappingType.Attribute));
                viewMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt694Length8(), typeof(string), "", MappingType.Attribute));

                columnMetadataTable = new DataTable(StringTable.ReadTextAt1174Length28());
                columnMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt7206Len16(), typeof(string), "", MappingType.Hidden));
                columnMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt566Len8(), typeof(string), "", MappingType.Attribute));
                columnMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt694Length8(), typeof(string), "", MappingType.Attribute));
                columnMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt25736Length12(), typeof(bool), "", MappingType.Attribute));
                columnMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt5658Length16(), typeof(bool), "", MappingType.Attribute));

                flagMetadataTable = new DataTable(StringTable.DecodeAt5230Len22());
                flagMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt7206Len16(), typeof(string), "", MappingType.Hidden));
                flagMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt566Len8(), typeof(string), "", MappingType.Attribute));
                flagMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt4806Length18(), typeof(bool), "", MappingType.Attribute));

                extraMetadataTable = new DataTable(StringTable.ReadTextAt4472Length32());
                // Unlike the other child tables, the extra table's parent-key column is
                // attribute-mapped, so the key value does appear in its XML output.
                extraMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt7206Len16(), typeof(string), "", MappingType.Attribute));
                extraMetadataTable.Columns.Add(new DataColumn(StringTable.DecodeAt566Len8(), typeof(string), "", MappingType.Attribute));
                extraMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt694Length8(), typeof(string), "", MappingType.Attribute));
                extraMetadataTable.Columns.Add(new DataColumn(StringTable.ReadTextAt10352Length14(), typeof(string), "", MappingType.Attribute));




                // Tables must be in the same DataSet before relations between them can be added to
                // its Relations collection.
                metadataDataSet.Tables.Add(listMetadataTable);
                metadataDataSet.Tables.Add(columnMetadataTable);
                metadataDataSet.Tables.Add(flagMetadataTable);
                metadataDataSet.Tables.Add(viewMetadataTable);
                metadataDataSet.Tables.Add(extraMetadataTable);
                // The primary key enforces one list row per key value; adding a duplicate throws
                // ConstraintException.
                listMetadataTable.PrimaryKey = new DataColumn[] { listMetadataTable.Columns[StringTable.DecodeAt566Len8()] };
                // The final true asks ADO.NET to create a unique constraint on the parent column
                // and a foreign key constraint on the child column. By default, deleting a list
                // row then cascades to its column rows.
                DataRelation dr = new DataRelation(StringTable.ReadTextAt3742Length44(), listMetadataTable.Columns[StringTable.DecodeAt566Len8()], columnMetadataTable.Columns[StringTable.DecodeAt7206Len16()], true);
                // Nested makes WriteXml write column rows inside their parent list element instead
                // of as separate top-level elements.
                dr.Nested = true;
                DataRelation dr1 = new DataRelation(StringTable.ReadTextAt24192Length38(), listMetadataTable.Columns[StringTable.DecodeAt566Len8()], flagMetadataTable.Columns[StringTable.DecodeAt7206Len16()], true);
                dr1.Nested = true;
                DataRelation dr2 = new DataRelation(StringTable.ReadTextAt22922Length36(), listMetadataTable.Columns[StringTable.DecodeAt566Len8()], viewMetadataTable.Columns[StringTable.DecodeAt7206Len16()], true);
                dr2.Nested = true;
                DataRelation dr3 = new DataRelation(StringTable.ReadTextAt29554Length50(), listMetadataTable.Columns[StringTable.DecodeAt566Len8()], extraMetadataTable.Columns[StringTable.DecodeAt7206Len16()], true);
                dr3.Nested = true;

                // Each relation is added to the DataSet only after its Nested flag is set; adding
                // them is what puts the constraints into force.
                metadataDataSet.Relations.Add(dr);
                metadataDataSet.Relations.Add(dr1);
                metadataDataSet.Relations.Add(dr2);
                metadataDataSet.Relations.Add(dr3);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ReadTextAt28390Length50(), new string[] { ex.Message });

            }
        }

        /// <summary>
        /// Makes a folder for a name under a base path and returns its full path. The name is
        /// passed through SanitizeFileName, and both the base folder and the child folder are
        /// created. For example, base "C:\out" and name "a:b" become "C:\out\a-b". An
        /// UnauthorizedAccessException is logged and rethrown. Other failures are logged and the
        /// last computed value is returned: the raw combination from the first step, or empty if
        /// even that step threw.
        /// </summary>
        internal static string CombineSafePath(string url, string DomainUName)
        {
            string absoluteURLs = string.Empty;
            try
            {

                // Computed before sanitising so the catch block has a path to return if a later
                // step fails.
                absoluteURLs = System.IO.Path.Combine(url, DomainUName);
                DomainUName = SanitizeFileName(DomainUName);

                // The parent is created first; LongPathFile2 is used so paths beyond the classic
                // length limit can still be created.
                LongPathFile2.CreateDirectory(url);
                absoluteURLs = System.IO.Path.Combine(url, DomainUName);
                LongPathFile2.CreateDirectory(absoluteURLs);

            }
            catch (UnauthorizedAccessException unAuthorisedAccessException)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt34904Len84(), new string[] { url, DomainUName, unAuthorisedAccessException.Message });
                // Rethrown so that callers such as ExportWebAsync stop on a permission failure
                // rather than exporting into a folder that was never created.
                throw;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt33396Len24(), new string[] { url, DomainUName, ex.Message });

            }

            return absoluteURLs;

        }

        /// <summary>
        /// Entry point for one task run. The result stays FailedInPreExecution unless the export
        /// finishes and the mapping below runs, so an exception at any earlier step returns that
        /// value. The flag for a scheduled run only affects where credentials come from.
        /// </summary>
        public async Task<TaskResult> RunTaskAsync(string taskName, bool isScheduledRun)
        {
            var result = TaskResult.FailedInPreExecution;
            try
            {
                // The activity library folder has to exist before the settings and source files
                // are copied into it.
                if (!LongPathFile2.DirectoryExists(ServerConnectionBase.DefaultLibraryName))
                {
                    LongPathFile2.CreateDirectory(ServerConnectionBase.DefaultLibraryName);
                }
                // The settings are published again in case the settings object changed after
                // construction.
                TaskSettings = base.settings;

                // Scheduled runs have no user to prompt, so saved credentials are fetched from
                // CredentialStore by domain user name and replace those given to the constructor.
                if (isScheduledRun && base.settings.SourceSite.SaveCredentials)
                {
                    base.Credentials = CredentialStore.GetCredentials(base.settings.SourceSite.DomainUserName);
                }

                // Resolved before export so that helpers reading SourceDomain see the final value.
                ResolveSourceDomain();

                // File.Copy with two arguments throws when the destination already exists; that
                // exception goes to the catch below and the run returns FailedInPreExecution.
                File.Copy(settings.GetSettingsFilePath(), string.Concat(ServerConnectionBase.DefaultLibraryName, StringTable.SettingsCopyName()));

                // The source file is copied only when it exists; a missing source file does not
                // stop the run here.
                if (File.Exists(settings.GetSourceFilePath()))
                {
                    File.Copy(settings.GetSourceFilePath(), string.Concat(ServerConnectionBase.DefaultLibraryName, StringTable.ReadText214()));
                }

                // A maximum of zero or less turns limiting off: for example 0 gives no file name
                // limit, while 50 turns the limit on with 50 as the cap.
                this.maxFileNameLength = base.settings.FileOptions.MaxAllowedFileNameLength;
                this.limitFileNameLength = this.maxFileNameLength > 0;
                this.maxFolderNameLength = base.settings.FolderOptions.MaxAllowedFolderNameLength;
                this.limitFolderNameLength = this.maxFolderNameLength > 0;

                await ExportItemsAsync();

                // Paths reported as reserved are only logged as an error; they do not change the
                // result.
                var reservedPathCount = FileNameBuilder.GetReservedPathCount();
                if (reservedPathCount > 0)
                {
                    DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.TaskLogSource(), StringTable.ReadText215(), new string[] { string.Format(StringTable.ReadText216(), reservedPathCount) });
                }

                // Any action logged with a negative result raised errorCount through
                // LogItemRecord. Any such error sets Incomplete here, replacing whatever state the
                // last processed object left in exportResult.
                if (errorCount > 0L)
                {
                    exportResult = ExportResult.Incomplete;
                }

                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.TaskLogSource(), StringTable.ReadText215(), new string[] { exportResult.ToString() });

                // Complete maps to Success. CouldntContinue or the default value maps to
                // FailedInPreExecution. Incomplete maps to CouldntCompleteExecution.
                if (exportResult == ExportResult.Complete)
                {
                    // Only the Complete state maps to a successful task result.
                    result = TaskResult.Success;
                }
                else if (exportResult == ExportResult.Incomplete)
                {
                    result = TaskResult.CouldntCompleteExecution;
                }
                else if (exportResult == ExportResult.CouldntContinue || exportResult == default(ExportResult))
                {
                    result = TaskResult.FailedInPreExecution;
                }
                else if (exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    // Stopping because the evaluation limit was reached is reported the same way
                    // as an incomplete run.
                    result = TaskResult.CouldntCompleteExecution;
                }
                else if (exportResult == ExportResult.InCompleteByCancellation)
                {
                    // A cancelled run gets its own result. Any ExportResult value not handled here
                    // keeps the initial FailedInPreExecution.
                    result = TaskResult.Cancelled;
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and the run reports FailedInPreExecution.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ReadText215(), new string[] { ex.Message });
            }

            return result;
        }

        /// <summary>
        /// Replaces each of ten characters that Windows forbids in file names with '-'. For example
        /// "a/b:c?" becomes "a-b-c-". Null or empty input gives an empty string. Characters outside
        /// the set, including control characters, pass through unchanged. On an exception the input
        /// as modified so far is returned after logging.
        /// </summary>
        internal static string SanitizeFileName(string input)
        {
            string result = string.Empty;

            try
            {
                if (string.IsNullOrEmpty(input))
                {
                    return string.Empty;
                }

                // '-' is not in this set, so the replacement cannot bring back a forbidden
                // character and the loop ends after one pass.
                var invalidWindowsFilePathChars = new char[] { '\"', '&', '*', ':', '<', '>', '?', '/', '|', '\\' };

                while (input.IndexOfAny(invalidWindowsFilePathChars) != -1)
                {
                    if (input.IndexOfAny(invalidWindowsFilePathChars) != -1)
                    {
                        // Aggregate runs Replace once per forbidden character over the running
                        // string, so a single pass clears all ten.
                        input = invalidWindowsFilePathChars.Aggregate(input, (current, c) => current.Replace(c, '-'));
                    }
                }

                result = input;
            }
            catch (Exception ex)
            {
                result = input;
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt36112Len24(), new string[] { input, ex.Message });

            }

            return result;
        }

        /// <summary>
        /// Convenience overload that opens a connection for the URL first. An empty URL, or a
        /// failed connection, gives a batch whose ObjectType is the default value, which callers
        /// treat as not found.
        /// </summary>
        private async Task<ExportBatch> ResolveTargetAsync(string absoluteUrl, ExportTarget target)
        {
            if (string.IsNullOrEmpty(absoluteUrl))
            {
                return new ExportBatch();
            }

            // ConnectAsync returns null on failure; the overload below turns a null connection
            // into an empty batch.
            var hooks = await ConnectAsync(absoluteUrl);
            return await ResolveTargetAsync(hooks, absoluteUrl, target);
        }

        /// <summary>
        /// Works out what the URL points to by checking in a fixed order: the root web, then the
        /// web that opens at the URL, then a list, then a folder or item inside that list. The
        /// first exact match fills the batch and returns. The batch is only filled right before
        /// each return, so on an exception or a miss the caller gets an empty batch whose
        /// ObjectType is the default. When a folder is found, target.FolderItem is also set as a
        /// side effect.
        /// </summary>
        private async Task<ExportBatch> ResolveTargetAsync(ExportApi.ExportHooks hooks, string absoluteUrl, ExportTarget target)
        {
            var batch = new ExportBatch();

            try
            {
                if (string.IsNullOrEmpty(absoluteUrl) || hooks == null)
                {
                    return batch;
                }

                // Built before any lookup so that a malformed URL throws here and reaches the
                // catch before any remote call is made.
                var requestUri = new Uri(absoluteUrl);
                // Case-insensitive comparison, so a URL that differs from the root web only in
                // letter case still resolves to the root site.
                if (string.Equals(hooks.GetRootWeb().GetUrl(), absoluteUrl, StringComparison.InvariantCultureIgnoreCase))
                {
                    batch.ObjectType = ObjectKind.Site;
                    batch.Web = hooks.GetRootWeb();
                    return batch;
                }

                // Opens the web that contains the URL; a URL deeper than a web still returns its
                // parent web, which the next comparison tells apart.
                var web = await hooks.OpenWebAsync(absoluteUrl);
                if (web == null)
                {
                    return batch;
                }

                if (string.Equals(web.GetUrl(), absoluteUrl, StringComparison.InvariantCultureIgnoreCase))
                {
                    batch.ObjectType = ObjectKind.Site;
                    batch.Web = web;
                    return batch;
                }

                // If lookup by URL fails, a list ID is tried. ExportItemsAsync fills
                // target.SiteUrl with the row's list ID before the calls that pass hooks; in the
                // earlier URL-only calls it is still unset, so no fallback happens.
                var list = await web.GetListByUrlAsync(requestUri);
                if (list == null)
                {
                    if (string.IsNullOrWhiteSpace(target.SiteUrl))
                    {
                        return batch;
                    }

                    // new Guid throws FormatException on text that is not a GUID; the catch logs
                    // it and returns the empty batch.
                    list = await web.GetListByIdAsync(new Guid(target.SiteUrl));
                    if (list == null)
                    {
                        return batch;
                    }
                }

                // Absolute paths are compared instead of whole URLs, so differences in scheme or
                // host spelling do not matter; the paths stay percent-encoded on both sides.
                var listUri = new Uri(await list.GetRootFolderUrlAsync());
                if (string.Equals(requestUri.AbsolutePath, listUri.AbsolutePath, StringComparison.InvariantCultureIgnoreCase))
                {
                    batch.ObjectType = ObjectKind.List;
                    batch.Web = web;
                    batch.List = list;
                    return batch;
                }

                // The separator is appended to the list path so that a sibling list whose path
                // merely starts with the same characters is not taken as a child. URLs outside the
                // list root fall through and return the empty batch.
                if (requestUri.AbsolutePath.StartsWith(string.Concat(listUri.AbsolutePath, StringTable.PathSeparatorSuffix()), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Folder lookup comes first. When it returns nothing, an item lookup by URL is
                    // tried, and a hit there is reported as an Item.
                    var item = await list.GetFolderByUrlAsync(requestUri);
                    if (item == null)
                    {
                        item = await list.GetItemByUrlAsync(requestUri);
                        if (item == null)
                        {
                            return batch;
                        }

                        batch.ObjectType = ObjectKind.Item;
                        batch.Web = web;
                        batch.List = list;
                        batch.Item = item;
                        return batch;
                    }

                    // The folder lookup can return an entry that is not a folder; such an entry is
                    // reported as an Item below.
                    if (item.IsFolder())
                    {
                        var folder = await item.GetFolderAsync();
                        // Stores the folder on the caller's target as well, so later stages can
                        // start from this folder instead of the list root.
                        target.FolderItem = folder;
                        batch.ObjectType = ObjectKind.Folder;
                        batch.Web = web;
                        batch.List = list;
                        batch.Item = item;
                        batch.Folder = folder;
                        return batch;
                    }

                    batch.ObjectType = ObjectKind.Item;
                    batch.Web = web;
                    batch.List = list;
                    batch.Item = item;
                    return batch;
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ResolveErrorText(), new string[] { absoluteUrl, ex.Message });
            }

            return batch;
        }

        /// <summary>
        /// Main loop over the source rows. It opens the reader and the item database, then for each
        /// page resolves the row's URL and folder or site options, prepares target folders,
        /// connects, and sends the resolved object to EnumerateItemsAsync or ProcessSiteAsync.
        /// Per-row failures are logged as action entries with negative codes and the loop goes on.
        /// After the loop, FinishProcessingAsync drains the workers and saves output. It does not
        /// run when the reader failed to open or when the outer catch fired.
        /// </summary>
        private async Task ExportItemsAsync()
        {
            // Taken once, so every row that asks for a timestamp subfolder gets the same folder
            // name for the whole run.
            var startTime = DateTime.Now;
            // A row is only exported when it passes the lastSiteUrl test further down; this
            // initial empty value lets every row pass.
            var lastSiteUrl = string.Empty;
            var sourceUrl = string.Empty;
            var targetPath = string.Empty;

            try
            {
                // OpenSourceReader sets totalRowCount; when it fails it has already set
                // CouldntContinue, and nothing below runs.
                if (CanStart() && OpenSourceReader())
                {
                    // The item database is created before the first row so that helpers can use
                    // ItemDatabase from the start.
                    await CreateDatabaseAsync();

                    int index = 0;
                    int page = 0;
                    // index counts rows that held a URL, page counts pages read. A blank URL steps
                    // index back but page keeps advancing. For example, with totalRowCount 3 and
                    // page 1 blank, pages 0 to 3 are read and three rows are handled. Pages that
                    // read no row at all do count toward index.
                    for (; index < totalRowCount; index++, page++)
                    {
                        DataRow row = null;
                        // TryAdd keeps the first cache for an index, so when a blank row makes an
                        // index repeat, the earlier cache stays in place.
                        pageCaches.TryAdd(index, new ResolutionCaches());
                        var target = new ExportTarget();

                        try
                        {
                            // The sheet-name suffix is removed before each read so that ReadPage
                            // gets the bare sheet name.
                            if (base.settings.GetSourceFile().SheetName.Contains(StringTable.SheetNameSuffix()))
                            {
                                base.settings.GetSourceFile().SheetName = base.settings.GetSourceFile().SheetName.Replace(StringTable.SheetNameSuffix(), "");
                            }

                            // Each page is expected to hold one row; only the first row of
                            // ContentTable is used and any others are ignored.
                            base.settings.GetSourceFile().ReadPage(page);
                            if (base.settings.GetSourceFile().ContentTable.Rows.Count > 0)
                            {
                                // Reading a row inside its own try means a page that cannot be
                                // read costs only that page and does not stop the run.
                                row = base.settings.GetSourceFile().ContentTable.Rows[0];
                            }
                            else
                            {
                                row = null;
                                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ReadPageErrorText(), new string[] { string.Format(StringTable.EmptyPageFormat(), page) });
                            }
                        }
                        catch (Exception ex)
                        {
                            DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ReadPageErrorText(), new string[] { ex.Message });
                            row = null;
                        }

                        // Empty or unreadable pages are skipped without stepping index back, so
                        // they count against totalRowCount.
                        if (row == null)
                        {
                            continue;
                        }

                        // Tested after the page is read. Breaking out still runs
                        // FinishProcessingAsync, so partial output is flushed and saved.
                        if (!CanContinue)
                        {
                            break;
                        }

                        // A DBNull cell is read as an empty string; a blank URL steps index back
                        // so that the row does not count.
                        sourceUrl = System.DBNull.Value.Equals(row[StringTable.UrlColumnName()]) ? "" : row[StringTable.UrlColumnName()].ToString();
                        if (string.IsNullOrWhiteSpace(sourceUrl))
                        {
                            index--;
                            continue;
                        }

                        // Normalises the URL in order: percent-decode, drop trailing '/', turn
                        // backslashes into '/'. For example "a%20b\c/" becomes "a b/c". Because
                        // trimming comes before replacement, a trailing backslash ends up as a
                        // trailing '/'.
                        sourceUrl = DecodeUrl(sourceUrl);
                        sourceUrl = sourceUrl.TrimEnd('/');
                        sourceUrl = sourceUrl.Replace('\\', '/');
                        // A DBNull target cell gives an empty target path, which the folder checks
                        // below then test.
                        targetPath = System.DBNull.Value.Equals(row[StringTable.TargetColumnName()]) ? "" : row[StringTable.TargetColumnName()].ToString();

                        var option = string.Empty;
                        var title = string.Empty;
                        var objectType = 0;
                        var listId = string.Empty;
                        var viewName = string.Empty;

                        // Detailed tasks take the option, view, title and object type from their
                        // own columns. URL tasks derive the option from a suffix on the URL.
                        if (settings.GetTaskType() == StringTable.DetailedTaskType())
                        {
                            option = System.DBNull.Value.Equals(row[StringTable.OptionColumnName()]) ? "" : row[StringTable.OptionColumnName()].ToString();
                            viewName = System.DBNull.Value.Equals(row[StringTable.ViewColumnName()]) ? "" : row[StringTable.ViewColumnName()].ToString();
                            title = System.DBNull.Value.Equals(row[StringTable.TitleColumnName()]) ? "" : row[StringTable.TitleColumnName()].ToString();
                            // int.Parse runs outside the per-row try, so a non-numeric object type
                            // ends the whole loop through the outer catch, and
                            // FinishProcessingAsync does not run.
                            objectType = System.DBNull.Value.Equals(row[StringTable.ObjectTypeColumnName()]) ? 0 : int.Parse(row[StringTable.ObjectTypeColumnName()].ToString());

                            // The list ID column is optional; when it is absent listId stays empty
                            // and the site branch below exports without a list ID check.
                            if (row.Table.Columns.Contains(StringTable.ListIdColumnName()))
                            {
                                listId = System.DBNull.Value.Equals(row[StringTable.ListIdColumnName()]) ? "" : row[StringTable.ListIdColumnName()].ToString();
                            }
                        }
                        else if (settings.GetTaskType() == StringTable.UrlTaskType())
                        {
                            // The suffixed URL is kept so that its ending can still be tested
                            // after sourceUrl has been cut back to the object URL.
                            var originalUrl = sourceUrl;

                            if (originalUrl.EndsWith(StringTable.OptionSuffixA()) || originalUrl.EndsWith(StringTable.OptionSuffixB()) || originalUrl.EndsWith(StringTable.OptionSuffixC()) || originalUrl.EndsWith(StringTable.UrlSeparatorText()))
                            {
                                // The suffix segment is cut off at the last '/'. A URL with no '/'
                                // makes Substring throw, which the outer catch handles.
                                sourceUrl = originalUrl.Substring(0, originalUrl.LastIndexOf('/'));
                                // Resolving decides whether the suffix is read as a folder option,
                                // for lists and folders, or as a site option; other kinds leave
                                // the option empty.
                                var batch = await ResolveTargetAsync(sourceUrl, target);

                                // For lists and folders, an unknown suffix falls back to
                                // FolderStructureOption.
                                if (batch.ObjectType == ObjectKind.List || batch.ObjectType == ObjectKind.Folder)
                                {
                                    if (originalUrl.EndsWith(StringTable.TopLevelSuffix()))
                                    {
                                        option = StringTable.TopLevelOnlyOption();
                                    }
                                    else if (originalUrl.EndsWith(StringTable.FolderStructureSuffix()))
                                    {
                                        option = StringTable.FolderStructureOption();
                                    }
                                    else if (originalUrl.EndsWith(StringTable.NoFolderSuffix()))
                                    {
                                        option = StringTable.NoFolderStructureOption();
                                    }
                                    else if (originalUrl.EndsWith(StringTable.FolderOnlySuffix()))
                                    {
                                        option = StringTable.FolderStructureOnlyOption();
                                    }
                                    else
                                    {
                                        option = StringTable.FolderStructureOption();
                                    }
                                }
                                else if (batch.ObjectType == ObjectKind.Site)
                                {
                                    // The same suffixes map to site options here. The folder-only
                                    // suffix has no site meaning and falls back to
                                    // SelfAndSubsitesOption.
                                    if (originalUrl.EndsWith(StringTable.TopLevelSuffix()))
                                    {
                                        option = StringTable.SelfOnlyOption();
                                    }
                                    else if (originalUrl.EndsWith(StringTable.FolderStructureSuffix()))
                                    {
                                        option = StringTable.SelfAndSubsitesOption();
                                    }
                                    else if (originalUrl.EndsWith(StringTable.NoFolderSuffix()))
                                    {
                                        option = StringTable.SubsitesOnlyOption();
                                    }
                                    else
                                    {
                                        option = StringTable.SelfAndSubsitesOption();
                                    }
                                }
                            }
                            else
                            {
                                // No suffix: the result is thrown away, but the call can still set
                                // target.FolderItem when the URL is a folder.
                                await ResolveTargetAsync(sourceUrl, target);
                            }
                        }

                        // This check ignores case while ApplySiteOption compares exactly, so a
                        // site option that differs only in case ends up in ApplySiteOption's
                        // fallback branch. Anything else, including empty, goes to
                        // ApplyFolderOption, which ignores an empty option.
                        if (string.Equals(option, StringTable.SelfAndSubsitesOption(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(option, StringTable.SubsitesOnlyOption(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(option, StringTable.SelfOnlyOption(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            ApplySiteOption(option, target);
                        }
                        else
                        {
                            ApplyFolderOption(option, target);
                        }

                        // sourceUrl can become empty after the suffix cut when the only '/' was at
                        // position 0; such a row is skipped and does not count.
                        if (System.DBNull.Value.Equals(sourceUrl) || sourceUrl == "")
                        {
                            index--;
                            continue;
                        }

                        // The source connection is closed once the last counted row has been read;
                        // a failure to close is only logged.
                        if (index == totalRowCount - 1)
                        {
                            try
                            {
                                base.settings.GetSourceFile().CloseConnection();
                            }
                            catch (Exception ex)
                            {
                                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.TaskLogSource(), StringTable.ExportItemsLogText(), new string[] { ex.Message });
                                row = null;
                            }
                        }

                        // Physical export needs an existing target folder. A missing one is
                        // created when allowed; otherwise the row is skipped and exportStatus
                        // becomes -2, a value CanProceed compares against haltingStatus.
                        if (base.settings.FileOptions.ExportPhysicalFile)
                        {
                            bool folderMissing = false;

                            if (!LongPathFile2.DirectoryExists(targetPath))
                            {
                                if (base.settings.FolderOptions.CreateUnavailableFolder)
                                {
                                    try
                                    {
                                        LongPathFile2.CreateDirectory(targetPath);
                                        this.exportStatus = 1;
                                    }
                                    catch (Exception ex)
                                    {
                                        folderMissing = true;
                                        DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { StringTable.CreateFolderErrorText(), targetPath, ex.Message });
                                        this.exportStatus = -2;
                                    }
                                }
                                else
                                {
                                    folderMissing = true;
                                    this.exportStatus = -2;
                                }
                            }

                            if (folderMissing)
                            {
                                continue;
                            }

                            // The timestamp subfolder is appended after the existence check, and
                            // it is created directly because its parent is known to exist.
                            if (base.settings.FolderOptions.CreateTimeStampUnderTargetLocation)
                            {
                                targetPath = Path.Combine(targetPath, startTime.ToString(StringTable.TimeStampFormat()));
                                LongPathFile2.CreateDirectory(targetPath);
                            }
                        }

                        // When metadata files go next to the list, the metadata path follows
                        // targetPath, including any timestamp subfolder. The row is skipped only
                        // when that folder is missing and creating it is not allowed.
                        if (base.settings.Metadata.CreateMetadataFile)
                        {
                            bool metadataFolderMissing = false;

                            if (base.settings.Metadata.UseListPathForMetadata)
                            {
                                base.settings.Metadata.MetadataFileExportPath = targetPath;

                                if (!LongPathFile2.DirectoryExists(base.settings.Metadata.MetadataFileExportPath) && !base.settings.Metadata.CreateUnavailableFolder)
                                {
                                    metadataFolderMissing = true;
                                    this.exportStatus = -2;
                                }

                                if (metadataFolderMissing)
                                {
                                    continue;
                                }
                            }
                        }

                        // Per-row try: any exception from here on is logged with code -1002 and
                        // the loop moves to the next row.
                        try
                        {
                            // Rows are skipped when base.ListName equals the search task type, or
                            // when lastSiteUrl is set and sourceUrl equals it or lies beneath it,
                            // compared without regard to case.
                            if (base.ListName != StringTable.SearchTaskType()
                                && (lastSiteUrl == string.Empty
                                    || !(string.Compare(lastSiteUrl, sourceUrl, true, CultureInfo.InvariantCulture) == 0
                                        || StringMatcher.StartsWith(sourceUrl.ToLower(), string.Concat(lastSiteUrl.ToLower(), StringTable.UrlSeparatorText())))))
                            {
                                // A fresh connection is opened for each row, because rows may
                                // point at different sites.
                                var hooks = await ConnectAsync(sourceUrl);

                                if (hooks != null)
                                {
                                    // ToItemType maps unknown codes, including 0, to List; the
                                    // code is mapped again below once the object has been
                                    // resolved.
                                    target.ItemKind = ToItemType(objectType);
                                    target.FilterQuery = sourceUrl;
                                    target.SiteUrl = listId;
                                    target.ListName = option;
                                    target.ViewName = viewName;
                                    // Takes the last path segment: for a URL ending in "/Docs"
                                    // this is "Docs". With no '/', LastIndexOf gives -1 and the
                                    // whole string is kept.
                                    target.SortField = target.FilterQuery.Substring(target.FilterQuery.LastIndexOf('/') + 1);
                                    target.Index = index;

                                    // Object type 0 means the row did not say what the URL is, so
                                    // it is resolved and recorded as 128, 256 or 512. A site
                                    // leaves 0, and a miss is logged with code -1000.
                                    if (objectType == 0)
                                    {
                                        // This overload reuses the connection already opened for
                                        // the row instead of connecting again.
                                        var resolved = await ResolveTargetAsync(hooks, sourceUrl, target);
                                        if (resolved.ObjectType == ObjectKind.List)
                                        {
                                            objectType = 128;
                                        }
                                        else if (resolved.ObjectType == ObjectKind.Folder)
                                        {
                                            objectType = 256;
                                        }
                                        else if (resolved.ObjectType == ObjectKind.Item)
                                        {
                                            objectType = 512;
                                        }

                                        target.ItemKind = ToItemType(objectType);

                                        if (resolved.ObjectType == ObjectKind.List || resolved.ObjectType == ObjectKind.Item || resolved.ObjectType == ObjectKind.Folder)
                                        {
                                            // Lists, folders and items all go through the list
                                            // enumerator; EnumerateItemsAsync picks the concrete
                                            // enumerator from the metadata type.
                                            await EnumerateItemsAsync(resolved, targetPath, target);
                                        }
                                        else if (resolved.ObjectType == ObjectKind.Site)
                                        {
                                            await ProcessSiteAsync(resolved.Web, targetPath, target);
                                        }
                                        else
                                        {
                                            // Code -1000 marks an object that was not found;
                                            // LogItemRecord counts it as an error because it is
                                            // negative.
                                            LogActionEntry(sourceUrl, targetPath, title, -1000, StringTable.ObjectNotFoundStatus());
                                            WriteStatisticsEntry(sourceUrl, targetPath, title, -1000, StringTable.ObjectNotFoundStatus());
                                            DiagnosticLogger.GetInstance().WriteWarning(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { StringTable.ObjectNotFoundText() });
                                        }
                                    }
                                    else if (objectType == 128 || objectType == 256 || objectType == 512)
                                    {
                                        // For known list, folder and item codes the stated type is
                                        // not checked against what resolves; only a complete miss
                                        // is logged.
                                        var resolved = await ResolveTargetAsync(hooks, sourceUrl, target);
                                        if (resolved.ObjectType == default(ObjectKind))
                                        {
                                            LogActionEntry(sourceUrl, targetPath, title, -1000, StringTable.ObjectNotFoundStatus());
                                            WriteStatisticsEntry(sourceUrl, targetPath, title, -1000, StringTable.ObjectNotFoundStatus());
                                            DiagnosticLogger.GetInstance().WriteWarning(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { StringTable.ObjectNotFoundText() });
                                        }
                                        else
                                        {
                                            await EnumerateItemsAsync(resolved, targetPath, target);
                                        }
                                    }
                                    else if (objectType == 32 || objectType == 64)
                                    {
                                        // Codes 32 and 64 mark a root site or subsite. Anything
                                        // other than 0, 32, 64, 128, 256 or 512 gets no handling
                                        // for the row.
                                        var web = await hooks.OpenWebAsync(sourceUrl);

                                        // The web that opens must start with the row URL, ignoring
                                        // case, so that a parent web opened for a deeper URL is
                                        // not exported in its place.
                                        if (web != null && web.GetUrl().StartsWith(sourceUrl, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // With no list ID the web is exported without an ID
                                            // check.
                                            if (string.IsNullOrWhiteSpace(listId))
                                            {
                                                DiagnosticLogger.GetInstance().WriteLine(web.GetId(), StringTable.LogSource(), StringTable.ExportingWebText(), new string[] { sourceUrl, web.GetUrl(), StringTable.NoListIdText() });
                                                await ProcessSiteAsync(web, targetPath, target);
                                            }
                                            else
                                            {
                                                System.Guid listGuid = System.Guid.Empty;
                                                // A given list ID must parse as a GUID that equals
                                                // the web's ID or the empty GUID; anything else is
                                                // logged as a mismatch with code -1000.
                                                if (System.Guid.TryParse(listId, out listGuid) && (listGuid.Equals(web.GetId()) || listGuid.Equals(System.Guid.Empty)))
                                                {
                                                    DiagnosticLogger.GetInstance().WriteLine(web.GetId(), StringTable.LogSource(), StringTable.ExportingWebText(), new string[] { sourceUrl, web.GetUrl(), StringTable.ListIdMatchText() });
                                                    await ProcessSiteAsync(web, targetPath, target);
                                                }
                                                else
                                                {
                                                    LogActionEntry(sourceUrl, targetPath, title, -1000, StringTable.ListIdMismatchStatus());
                                                    WriteStatisticsEntry(sourceUrl, targetPath, title, -1000, StringTable.ListIdMismatchStatus());
                                                    DiagnosticLogger.GetInstance().WriteWarning(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { StringTable.ListIdMismatchText() });
                                                }
                                            }
                                        }
                                        else
                                        {
                                            LogActionEntry(sourceUrl, targetPath, title, -1000, StringTable.WebNotFoundStatus());
                                            WriteStatisticsEntry(sourceUrl, targetPath, title, -1000, StringTable.WebNotFoundStatus());
                                            DiagnosticLogger.GetInstance().WriteWarning(Guid.Empty, StringTable.LogSource(), StringTable.WebNotFoundText(), Array.Empty<string>());
                                        }
                                    }
                                }
                                else
                                {
                                    // A failed connection is logged with code -1001 and, unlike
                                    // the not-found cases, writes no statistics entry.
                                    LogActionEntry(sourceUrl, targetPath, title, -1001, StringTable.ConnectFailedStatus());
                                    DiagnosticLogger.GetInstance().WriteWarning(Guid.Empty, StringTable.LogSource(), StringTable.ConnectFailedText(), Array.Empty<string>());
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Both the outer and the inner exception messages are logged, with a
                            // fixed text standing in when there is no inner exception.
                            DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { ex.Message, sourceUrl });

                            DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] {
                                          ex.InnerException?.Message ?? StringTable.NoInnerErrorText(), sourceUrl });

                            LogActionEntry(sourceUrl, targetPath, title, -1002, ex.Message);
                        }
                    }

                    // Runs once after the loop, including after an early break, so the workers are
                    // drained and output is saved even for a partial run.
                    await FinishProcessingAsync();
                }
            }
            catch (Exception ex)
            {
                // Failures outside the per-row try, such as a bad object type, end the loop and
                // are logged with code -2001.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ExportItemsLogText(), new string[] { ex.Message });
                LogActionEntry(sourceUrl, targetPath, string.Empty, -2001, ex.Message);
            }
        }

        /// <summary>
        /// Writes one row to the extended action log for a row that could not be exported. The
        /// fields are filled as the code assigns them: SiteTitle holds the target path, ListTitle
        /// the source URL, ListUrl the title, Revision the result code and ListDescription the
        /// status text. ContentType gets a fresh unique ID, so no two entries share it. A failed
        /// write is logged and swallowed.
        /// </summary>
        private void WriteStatisticsEntry(string sourceUrl, string targetPath, string title, int result, string status)
        {
            try
            {
                var entry = new ExportStatistics();
                entry.SiteTitle = targetPath;
                entry.OutputFolder = StringTable.ReadText365();
                entry.SiteUrl = StringTable.ReadText365();
                entry.Status = "";
                entry.ListUrl = title;
                entry.Level = 1;
                entry.Owner = "";
                entry.Author = "";
                entry.Revision = result;
                entry.ListTitle = sourceUrl;
                entry.ListDescription = status;
                entry.ExitCode = 0;
                entry.FolderPath = StringTable.StatisticsFolderText();
                entry.Notes = string.Empty;
                entry.ContentType = string.Concat(StringTable.DecodeAt22874Len4(), UniqueIdGenerator.GenerateUniqueId());
                entry.ExportedBytes = 0L;
                entry.TotalBytes = 0L;
                this.ExtendedActionLogWriter.WriteAction(entry);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt23390Len54(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Builds an action log entry with item type 1 for a row-level outcome and passes it to
        /// LogItemRecord. Negative status codes such as -1000 to -1002 and -2001 therefore also
        /// reach the error log and raise errorCount, which makes RunTaskAsync report Incomplete.
        /// </summary>
        private void LogActionEntry(string absoluteURLs, string dateTimeStampPath, string listTitle, int status, string taskName)
        {
            try
            {
                var logEntry = new ActionLogEntry();
                logEntry.SourceIndex = 0;
                logEntry.ActionSourceAbsoluteURL = absoluteURLs;
                // The base URL is set to the same value as the absolute URL because a row-level
                // entry has no separate parent.
                logEntry.ActionSourceBaseURL = logEntry.ActionSourceAbsoluteURL;
                logEntry.ActionItemName = listTitle;
                logEntry.ActionDestination = dateTimeStampPath;
                logEntry.ActionResult = status;
                logEntry.ActionStatus = taskName;
                logEntry.ActionItemType = 1;
                logEntry.ActionID = StringTable.ReadText365();
                LogItemRecord(logEntry);

            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt32722Len36(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Picks the enumerator for a resolved list, folder or item and runs it. Folder metadata on
        /// anything other than a file or item uses the list exporter from App.Sharepoint.Export;
        /// everything else uses the statistics calculator. Whatever happens, the finally block sets
        /// exportResult from the current halt, cancellation and limit state. The value therefore
        /// reflects the most recent object handled, not the whole run.
        /// </summary>
        private async Task EnumerateItemsAsync(ExportBatch batch, string dateTimeStampPath, ExportTarget target)
        {
            try
            {
                ItemEnumerator enumerator = null;
                var objectType = batch.ObjectType;
                if (TaskSettings.Metadata.MetadataType == MetadataKind.Folderdata && objectType != ObjectKind.File && objectType != ObjectKind.Item)
                {
                    enumerator = new App.Sharepoint.Export.SharePointListExporter(this, batch.Web, batch.List, dateTimeStampPath, target);
                }
                else
                {
                    enumerator = new SharePointListStatisticsCalculator(this, batch.Web, batch.List, dateTimeStampPath, target);
                }

                await enumerator.EnumerateAsync();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.EnumerateErrorText(), new string[] { ex.Message });
            }
            finally
            {
                // Checked in priority order: a halt wins over cancellation, which wins over the
                // evaluation limit; only when none applies is the state Complete.
                if (!this.CanProceed)
                {
                    this.exportResult = ExportResult.CouldntContinue;
                }
                else if (this.IsCancelled)
                {
                    this.exportResult = ExportResult.InCompleteByCancellation;
                }
                else if (!EvalLimitGuard.IsWithinLimit())
                {
                    this.exportResult = ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    this.exportResult = ExportResult.Complete;
                }
            }
        }

        /// <summary>
        /// Maps the numeric object codes used in source rows to item kinds: 32 root site, 64
        /// subsite, 128 list, 256 folder, 512 item. Any other value, including 0, becomes List.
        /// </summary>
        private ItemType ToItemType(int objectType)
        {
            switch (objectType)
            {
                case 32:
                    return ItemType.RootSite;
                case 64:
                    return ItemType.SubSite;
                case 128:
                    return ItemType.List;
                case 256:
                    return ItemType.Folder;
                case 512:
                    return ItemType.Item;
                default:
                    return ItemType.List;
            }
        }

        /// <summary>
        /// Opens a connection for a URL using the configured authentication mode. Web login uses
        /// browser cookies; ADFS uses an auth cookie; Office365 builds cookies from the base
        /// credentials; other modes pass the base credentials. Cookies take priority over
        /// credentials. The method returns null when neither was produced, for example when
        /// DomainUserName is blank in a non-web-login mode, or when any step throws.
        /// </summary>
        private async Task<ExportApi.ExportHooks> ConnectAsync(string absoluteUrl)
        {
            try
            {
                ICredentials newCredentials = null;
                CookieContainer cookies = null;

                // Web login needs no stored user name, so it is tested before the DomainUserName
                // check that the other modes require.
                if (base.AuthenticationMode == AuthMode.WebLogin)
                {
                    // The parent window is set on a static member, so it applies to every
                    // connection created through ExportHooks afterwards.
                    ExportApi.ExportHooks.ParentWindow = base.ownerForm;

                    cookies = await ExportApi.ExportHooks.LoadCookiesAsync(absoluteUrl, false);
                    // One cookie or fewer is treated as not signed in, and the load is tried again
                    // with the second argument true.
                    if (cookies == null || cookies.Count <= 1)
                    {
                        cookies = await ExportApi.ExportHooks.LoadCookiesAsync(absoluteUrl, true);
                    }
                }
                else if (!string.IsNullOrWhiteSpace(base.settings.SourceSite.DomainUserName))
                {
                    if (base.AuthenticationMode == AuthMode.ADFS)
                    {
                        // ADFS credentials always come from CredentialStore by user name, not from
                        // the credentials passed to the constructor.
                        newCredentials = CredentialStore.GetCredentials(base.settings.SourceSite.DomainUserName);
                        var authCookie = ExportApi.ExportHooks.GetAuthCookie(absoluteUrl, base.AuthenticationMode, newCredentials);
                        cookies = new CookieContainer();
                        cookies.Add(authCookie);
                    }
                    else if (base.AuthenticationMode == AuthMode.Office365)
                    {
                        newCredentials = CredentialStore.GetCredentials(base.settings.SourceSite.DomainUserName);
                        // The cast throws InvalidCastException when the base credentials are not a
                        // NetworkCredential; the catch then logs it and the method returns null.
                        var networkCredential = (NetworkCredential)base.Credentials;
                        cookies = new ExportApi.OnlineCookieProvider(absoluteUrl, networkCredential.UserName, networkCredential.Password).GetCookies();

                        if (!string.IsNullOrEmpty(networkCredential.UserName))
                            DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.ConnectionLogSource(), StringTable.ReadText165(), new string[] { networkCredential.UserName });
                    }
                    else
                    {
                        // For the remaining modes the base credentials are used as they are; a
                        // null value makes the user name access throw and the method return null.
                        newCredentials = base.Credentials;
                        var networkCredential = (NetworkCredential)newCredentials;

                        if (!string.IsNullOrEmpty(networkCredential.UserName))
                            DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.ConnectionLogSource(), StringTable.ConnectedUserText(), new string[] { networkCredential.UserName });
                    }
                }

                // A cookie container, when present, is used even if credentials were also found.
                if (cookies != null || newCredentials != null)
                {
                    if (cookies != null)
                    {
                        return await ExportApi.ExportHooks.CreateAsync(absoluteUrl, base.AuthenticationMode, cookies);
                    }

                    return await ExportApi.ExportHooks.CreateAsync(absoluteUrl, base.AuthenticationMode, newCredentials);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ConnectErrorText(), new string[] { ex.Message });
            }

            return null;
        }

        /// <summary>
        /// Drains the pipeline and writes the output files, in order: the service worker is
        /// completed and marked done, then the export worker. Only after both have finished are
        /// sessions flushed and moved. Then the export handler and action processor are completed,
        /// and finally both DataSets are saved. An exception at any step skips every later step,
        /// including the XML saves, and is logged with its stack trace.
        /// </summary>
        private async Task FinishProcessingAsync()
        {
            try
            {
                await serviceWorker.CompleteAsync();
                // Set only after the service worker has completed, so anything reading
                // CompletedFlag sees true only once that stage is drained.
                counters.CompletedFlag = true;
                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.LogSource(), StringTable.ServiceWorkerDoneText(), Array.Empty<string>());

                await exportWorker.CompleteAsync();
                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.LogSource(), StringTable.ExportWorkerDoneText(), Array.Empty<string>());

                // Sessions are closed and moved only after both workers have completed.
                await FlushSessionsAsync();
                await exportHandler.CompleteAsync();
                await actionProcessor.CompleteAsync();

                // The DataSets are saved last so that rows added by the completing stages are
                // included.
                SaveMetadataXml();
                SaveResultXml();
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.FinishErrorText(), new string[] { ex.Message, ex.StackTrace });
            }
        }

        /// <summary>
        /// Flushes and closes every open export session and moves each session file to the
        /// destination recorded for its path. Only failed moves are written to the action, error
        /// and extended logs; a successful move is logged to diagnostics only. A failure inside the
        /// per-session try affects only that session. A failure in FlushAsync or CloseWriter
        /// reaches the outer catch and leaves the remaining sessions unprocessed.
        /// </summary>
        private async Task FlushSessionsAsync()
        {
            try
            {
                if (openSessions.Count <= 0)
                {
                    return;
                }

                // Values on a ConcurrentDictionary returns a snapshot, so sessions added during
                // the loop are not visited.
                foreach (var session in openSessions.Values)
                {
                    // Flushed and closed before the move so that the file holds all buffered data
                    // and is no longer held open.
                    await session.FlushAsync();
                    session.CloseWriter();

                    // Spreadsheet writers also hold an inner session that is released once the
                    // writer is closed.
                    if (session is SpreadsheetWriter)
                    {
                        (session as SpreadsheetWriter)?.Session?.Release();
                    }

                    if (session != null)
                    {
                        string moveError = string.Empty;
                        var logEntry = new ActionLogEntry();
                        var entryStatistics = new ExportStatistics();

                        try
                        {
                            string sourcePath = session.FilePath;
                            // Throws KeyNotFoundException when no destination was recorded for the
                            // file path; the catch turns this into a logged move failure for that
                            // session.
                            string destinationPath = sourceSiteUrlToProxySiteUrl[sourcePath];

                            logEntry.SourceIndex = 0;
                            // The entry is prepared as a failure, with result -1 and failure
                            // texts, before the move. It is only written when the move fails, and
                            // its negative result then raises errorCount.
                            logEntry.ActionResult = -1;
                            logEntry.ActionSourceAbsoluteURL = sourcePath;
                            logEntry.ActionDestination = destinationPath;

                            var fileInfo = new FileInfo(sourcePath);
                            logEntry.ActionItemName = fileInfo.Name;
                            logEntry.ActionSourceBaseURL = fileInfo.Directory.FullName;
                            logEntry.ActionStatus = StringTable.MoveFailedStatus();
                            logEntry.ActionRemarks = StringTable.MoveFailedRemarks();

                            entryStatistics.ContentType = StringTable.MoveFailedContentType();
                            entryStatistics.Tag = string.Empty;
                            entryStatistics.SiteTitle = destinationPath;
                            entryStatistics.OutputFolder = string.Empty;
                            entryStatistics.SiteUrl = string.Empty;
                            entryStatistics.Status = string.Empty;
                            entryStatistics.ListUrl = fileInfo.Name;
                            entryStatistics.ListDescription = logEntry.ActionStatus;
                            entryStatistics.Owner = logEntry.ActionRemarks;
                            entryStatistics.Author = "";
                            entryStatistics.ListTitle = sourcePath;
                            entryStatistics.ExitCode = 0;
                            entryStatistics.Category = StringTable.MoveFailedCategory();
                            entryStatistics.FolderPath = StringTable.MoveFailedFolder();
                            entryStatistics.Revision = -1;
                            entryStatistics.Notes = string.Empty;
                            entryStatistics.Level = 1;

                            // The destination folder is created first so that the move does not
                            // fail for lack of a parent folder.
                            LongPathFile2.CreateDirectory(Path.GetDirectoryName(destinationPath));

                            // An existing file at the destination is deleted first. If the delete
                            // fails, its error message skips the move and is reported as the
                            // failure.
                            if (LongPathFile.FileExists(destinationPath))
                            {
                                LongPathFile.TryDeleteFile(destinationPath, out moveError);
                            }

                            if (string.IsNullOrWhiteSpace(moveError))
                            {
                                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.LogSource(), StringTable.MoveFileLogText(), new string[] { StringTable.MoveFileAction(), session.FilePath, destinationPath });

                                // If TryMoveFile returns false without an error message, nothing
                                // is logged for this session.
                                if (LongPathFile.TryMoveFile(sourcePath, destinationPath, out moveError))
                                {
                                    DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.LogSource(), StringTable.MoveFileLogText(), new string[] { StringTable.MoveFileAction(), session.FilePath, destinationPath, StringTable.MoveFileDoneText() });
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            moveError = ex.Message;
                            DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.MoveFileLogText(), new string[] { StringTable.MoveFileErrorText(), session?.FilePath ?? StringTable.UnknownFileText(), ex.Message });
                        }
                        finally
                        {
                            // Runs whether the move failed by error text or by exception; the
                            // entry's status and remarks are refreshed before it is written.
                            if (!string.IsNullOrWhiteSpace(moveError))
                            {
                                logEntry.ActionStatus = StringTable.MoveFailedStatus();
                                logEntry.ActionRemarks = moveError;
                                entryStatistics.ListDescription = logEntry.ActionStatus;
                                entryStatistics.Owner = logEntry.ActionRemarks;
                                LogItemRecord(logEntry);
                                this.ExtendedActionLogWriter.WriteAction(entryStatistics);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.MoveFileLogText(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Writes the result DataSet as XML to a file in the activity folder. An existing file is
        /// truncated rather than appended to. The path is built with string.Concat, so any
        /// separator has to come from the appended text. Errors, including missing tables, are
        /// logged and swallowed.
        /// </summary>
        private void SaveResultXml()
        {
            try
            {
                string filePath = string.Concat(ActivityFolder, StringTable.DecodeAt10786Len50());
                // Truncate is only valid on an existing file and CreateNew only on a missing one,
                // hence the existence check to pick the mode.
                using (FileStream stream = new FileStream(filePath, File.Exists(filePath) ? FileMode.Truncate : FileMode.CreateNew, FileAccess.Write))
                {
                    resultDataSet.WriteXml(stream);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt31920Len50(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Writes the metadata DataSet as XML in the activity folder, through an XmlTextWriter so
        /// the file is encoded as UTF-16. Nested relations make each list element contain its
        /// column, flag, view and extra rows. An existing file is truncated first; errors are
        /// logged and swallowed.
        /// </summary>
        internal void SaveMetadataXml()
        {
            string filePath = string.Concat(ActivityFolder, StringTable.ReadText286());
            XmlTextWriter writer = null;
            try
            {
                using (FileStream stream = new FileStream(filePath, File.Exists(filePath) ? FileMode.Truncate : FileMode.CreateNew, FileAccess.Write))
                {
                    // Encoding.Unicode is UTF-16, so the XML declaration and the bytes in the file
                    // use that encoding.
                    writer = new XmlTextWriter(stream, Encoding.Unicode);
                    metadataDataSet.WriteXml(writer);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt8934Len28(), StringTable.DecodeAt232Len10(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Creates or opens the task's item database in the data folder, named from the task name,
        /// and issues the table-creation command. A failure is only logged, leaving ItemDatabase
        /// null or unopened for the rest of the run.
        /// </summary>
        private async Task CreateDatabaseAsync()
        {
            try
            {
                itemDatabase = new SqliteWriter(string.Format(StringTable.DatabasePathFormat(), string.Concat(AppFolders.GetDataFolder(), StringTable.PathSeparatorText(), settings.GetTaskName()), StringTable.DatabaseKey()), default(CancellationToken));
                await itemDatabase.CreateOrOpenAsync();

                // The same command is submitted and then queued for writing, matching how the log
                // table is created.
                var command = new SQLiteCommand(string.Format(StringTable.CreateTableFormat(), StringTable.ItemTableName()));
                await itemDatabase.SubmitCommandAsync(command);
                await itemDatabase.EnqueueWriteAsync(command);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.CreateDatabaseErrorText(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Creates the log table in the given database. When the database is null, a writer is
        /// opened at a path built from the folder, list ID and counter. That writer lives only in
        /// the local parameter and is not handed back to the caller. ResolveItemAsync always passes
        /// an open database.
        /// </summary>
        private async Task CreateLogTableAsync(SqliteWriter database, string folderPath, string listId, string counter)
        {
            try
            {
                string databasePath = string.Format(StringTable.DatabasePathFormat(), folderPath, string.Concat(listId, StringTable.NameSeparatorText(), counter));
                if (database == null)
                {
                    database = new SqliteWriter(databasePath, default(CancellationToken));
                    await database.CreateOrOpenAsync();
                }

                var command = new SQLiteCommand(string.Format(StringTable.CreateLogTableFormat(), StringTable.LogTableName()));
                await database.SubmitCommandAsync(command);
                await database.EnqueueWriteAsync(command);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.CreateLogTableErrorText(), new string[] { ex.Message });
            }
        }

        internal ConcurrentDictionary<string, global::MetadataFileWriters.ExportSession> OpenSessions
        {
            get { return openSessions; }
        }

        /// <summary>
        /// No work is done for skipped items; a completed task is returned so callers can await it
        /// the same way as real work.
        /// </summary>
        internal Task SkipItemAsync(ExportContext context)
        {
            return ExportApi.ExportHooks.CompletedTask;
        }

        /// <summary>
        /// Creates a separate SQLite database for one list and fills its log table with the IDs and
        /// URLs of the items that the definition selects. For a list or subsite that is every item;
        /// for a folder it is the folder and everything below it; for an item it is that one item.
        /// Returns the open database, or null after logging if any step throws.
        /// </summary>
        internal async Task<SqliteWriter> ResolveItemAsync(ExportContext context)
        {
            try
            {
                var list = context.list;
                SQLiteCommand command = null;
                var definition = context.definition;

                // The shared counter is bumped atomically, so parallel callers each get a distinct
                // database file name even for the same list.
                Interlocked.Increment(ref databaseCounter);
                string counter = databaseCounter.ToString(StringTable.CounterFormat());
                // Databases are grouped in a folder named after the parent web's ID; the file name
                // combines the list ID and the counter.
                string folderPath = Path.Combine(base.activityLogPath, StringTable.ListDatabaseFolder(), list.GetParentWeb().GetId().ToString());
                LongPathFile2.CreateDirectory(folderPath);

                var database = new SqliteWriter(string.Format(StringTable.DatabasePathFormat(), folderPath, string.Concat(list.GetId().ToString(), StringTable.NameSeparatorText(), counter)), default(CancellationToken));
                await database.CreateOrOpenAsync();
                await CreateLogTableAsync(database, folderPath, list.GetId().ToString(), counter);

                // A definition with no kind is handled like a whole list, as are subsites.
                if (definition.ItemKind == ItemType.List || definition.ItemKind == default(ItemType) || definition.ItemKind == ItemType.SubSite)
                {
                    // These counters are raised up front from list totals, by one, by the field
                    // count and by the item count, before any row is written.
                    Interlocked.Increment(ref counters.SkippedItemCount);
                    Interlocked.Add(ref counters.ExportedFieldCount, list.GetFieldCount());

                    var items = await list.GetListItemsAsync();
                    Interlocked.Add(ref counters.FailedItemCount, items.Count);

                    // The callback returns CanContinue, so iteration stops early once the run is
                    // halted, cancelled or out of its evaluation limit.
                    await list.ForEachItemAsync(async folder =>
                    {
                        await InsertRowAsync(list, folder, command, database);
                        return CanContinue;
                    });
                }
                else if (definition.ItemKind == ItemType.Folder)
                {
                    // The folder URL comes from the definition's FilterQuery, which
                    // ExportItemsAsync set to the row's source URL.
                    var entry = await list.GetFolderByUrlAsync(new Uri(definition.FilterQuery));
                    if (entry != null)
                    {
                        // Children are recorded first, depth first, and the folder's own row is
                        // inserted afterwards.
                        if (entry.IsFolder())
                        {
                            var folder = await entry.GetFolderAsync();
                            context.definition.FolderItem = folder;
                            await RunFilterAsync(folder, list, command, database);
                        }

                        Interlocked.Increment(ref counters.ExportedFieldCount);
                        await InsertRowAsync(list, entry, command, database);
                    }
                }
                else if (definition.ItemKind == ItemType.Item)
                {
                    // A missing item is only logged as a warning; the empty database is still
                    // returned.
                    var entry = await list.GetItemByUrlAsync(new Uri(definition.FilterQuery));
                    if (entry != null)
                    {
                        Interlocked.Increment(ref counters.ExportedFieldCount);
                        await InsertRowAsync(list, entry, command, database);
                    }
                    else
                    {
                        DiagnosticLogger.GetInstance().WriteWarning(list.GetId(), StringTable.LogSource(), StringTable.ResolveItemErrorText(), new string[] { StringTable.ItemNotFoundText() });
                    }
                }

                await database.EnqueueWriteAsync(command);
                return database;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.ResolveItemErrorText(), new string[] { ex.Message });
            }

            return null;
        }

        /// <summary>
        /// Inserts one entry's ID and URL into the log table through the database's command queue.
        /// A folder uses its folder URL instead of the entry URL. The entry bumps one counter
        /// chosen by kind: BytesTotal for folders, ElapsedTime for document library files,
        /// ExportedFolderCount otherwise. The command argument is replaced, not reused. Returns the
        /// submitted command, or null after logging a failure.
        /// </summary>
        private async Task<SQLiteCommand> InsertRowAsync(ExportApi.ExportOptions list, ExportApi.ExportEntry entry, SQLiteCommand command, SqliteWriter database)
        {
            string itemId = string.Empty;
            string itemUrl = string.Empty;

            try
            {
                // ID and URL are read first so that the catch can log them even when a later step
                // fails.
                itemId = entry.GetId();
                itemUrl = await entry.GetUrlAsync();

                if (entry.IsFolder())
                {
                    var folder = await entry.GetFolderAsync();
                    itemUrl = folder.GetUrl();
                    Interlocked.Increment(ref this.counters.BytesTotal);
                }
                else if (list.GetBaseType() == SPBaseType.DocumentLibrary)
                {
                    Interlocked.Increment(ref this.counters.ElapsedTime);
                }
                else
                {
                    Interlocked.Increment(ref this.counters.ExportedFolderCount);
                }

                // A new parameterised command per row, so values are bound as parameters rather
                // than joined into the SQL text.
                var cmdText = string.Format(StringTable.ReadText133(), StringTable.LogTableName());
                command = new SQLiteCommand(cmdText);

                command.Parameters.AddWithValue(StringTable.IdParameterName(), itemId);
                command.Parameters.AddWithValue(StringTable.UrlParameterName(), itemUrl);

                await database.SubmitCommandAsync(command);
                return command;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.InsertRowErrorText(), new string[] { itemId, itemUrl, ex.Message });
            }

            return null;
        }

        /// <summary>
        /// Same as the entry overload, but for folder objects yielded while iterating, and it also
        /// adds each object's size to StartedAtTicks.
        /// </summary>
        private async Task<SQLiteCommand> InsertRowAsync(ExportApi.ExportOptions list, ExportApi.ExportFolder folder, SQLiteCommand command, SqliteWriter database)
        {
            string itemId = string.Empty;
            string itemUrl = string.Empty;

            try
            {
                itemId = folder.GetId();
                itemUrl = folder.GetUrl();

                if (folder.IsFolder())
                {
                    Interlocked.Increment(ref this.counters.BytesTotal);
                }
                else if (list.GetBaseType() == SPBaseType.DocumentLibrary)
                {
                    Interlocked.Increment(ref this.counters.ElapsedTime);
                }
                else
                {
                    Interlocked.Increment(ref this.counters.ExportedFolderCount);
                }

                // Interlocked.Add keeps the running size total correct when many rows are inserted
                // in parallel.
                Interlocked.Add(ref this.counters.StartedAtTicks, folder.GetSize());

                var cmdText = string.Format(StringTable.ReadText133(), StringTable.LogTableName());
                command = new SQLiteCommand(cmdText);

                command.Parameters.AddWithValue(StringTable.IdParameterName(), itemId);
                command.Parameters.AddWithValue(StringTable.UrlParameterName(), itemUrl);

                await database.SubmitCommandAsync(command);
                return command;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.InsertRowErrorText(), new string[] { itemId, itemUrl, ex.Message });
            }

            return null;
        }

        /// <summary>
        /// Decides whether the root web itself is exported, then walks it and its subsites through
        /// ExportWebAsync. Options that include the root web let site rules veto it, and the
        /// subsites-only option always excludes it. Any other option keeps it. As in
        /// EnumerateItemsAsync, the finally block sets exportResult from the current halt,
        /// cancellation and limit state.
        /// </summary>
        private async Task ProcessSiteAsync(ExportApi.ExportContext rootWeb, string targetPath, ExportTarget target)
        {
            try
            {
                bool includeRootWeb = true;

                if (target.SiteSettings.ExportSiteoption == SiteOption.IncludeSelfWebAndItsDescendentWebs ||
                    target.SiteSettings.ExportSiteoption == SiteOption.IncludeOnlySelfWeb)
                {
                    includeRootWeb = await CheckSiteRulesAsync(rootWeb);
                }
                else if (target.SiteSettings.ExportSiteoption == SiteOption.ExcludeSelfWebAndIncludeOnlyItsDescendentWebs)
                {
                    // The root is skipped but still walked, so its subsites are reached through
                    // ExportWebAsync.
                    includeRootWeb = false;
                }

                await ExportWebAsync(rootWeb, includeRootWeb, targetPath, target);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(rootWeb.GetId(), StringTable.LogSource(), StringTable.ProcessSiteErrorText(), new string[] { ex.Message });
            }
            finally
            {
                if (!this.CanProceed)
                {
                    this.exportResult = ExportResult.CouldntContinue;
                }
                else if (this.IsCancelled)
                {
                    this.exportResult = ExportResult.InCompleteByCancellation;
                }
                else if (!EvalLimitGuard.IsWithinLimit())
                {
                    this.exportResult = ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    this.exportResult = ExportResult.Complete;
                }
            }
        }

        /// <summary>
        /// Returns whether a web passes the site export rules. With no rules, or with conditions
        /// switched off, every web passes. Otherwise the result is false only when the rule
        /// evaluates true and ExportRuleAsync returns false. A rule that evaluates false, or an
        /// exception, leaves the web included.
        /// </summary>
        private async Task<bool> CheckSiteRulesAsync(ExportApi.ExportContext web)
        {
            bool result = true;

            if (TaskSettings.SiteMetadataRules.Count <= 0 || !TaskSettings.SiteRuleSettings.ApplyExportCondition)
            {
                return result;
            }

            try
            {
                RuleMetadataExporter ruleExporter = new RuleMetadataExporter(web);
                if (await ruleExporter.EvaluateRuleAsync())
                {
                    return await ruleExporter.ExportRuleAsync();
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(web.GetId(), StringTable.LogSource(), StringTable.SiteRuleErrorText(), new string[] { ex.Message });
            }

            return result;
        }

        /// <summary>
        /// Exports one web and then recurses into its subsites, carrying the folder path down. An
        /// excluded web is still counted and its subsites still visited, using the parent's folder
        /// path. A subsite whose export fails is logged without stopping its siblings at higher
        /// levels.
        /// </summary>
        private async Task ExportWebAsync(ExportApi.ExportContext web, bool includeWeb, string targetPath, ExportTarget target)
        {
            try
            {
                if (!CanContinue)
                {
                    return;
                }

                // Counted for every web visited, whether or not it passes the rules.
                Interlocked.Increment(ref this.counters.ExportedItemCount);

                if (includeWeb)
                {
                    var webUrl = web.GetUrl();

                    // The action processor is told about each included web before its folder is
                    // prepared.
                    await actionProcessor.PostAsync(new ExportContext2(webUrl));

                    if (TaskSettings.FileOptions.ExportPhysicalFile)
                    {
                        // The web title is the folder name unless a name tag is configured, in
                        // which case the tag's tokens are replaced by the web's ID, leaf name,
                        // URL, title and current time.
                        var folderName = web.GetTitle();

                        if (!string.IsNullOrWhiteSpace(TaskSettings.FolderOptions.SiteFolderNameTag))
                        {
                            folderName = TaskSettings.FolderOptions.SiteFolderNameTag;
                            folderName = folderName.Replace(StringTable.SiteIdToken(), web.GetId().ToString());

                            var slashIndex = webUrl.LastIndexOf('/');
                            // The leaf is the text after the last '/'; with no '/' beyond position
                            // 0 the leaf is empty.
                            var leafName = slashIndex > 0 ? webUrl.Substring(slashIndex + 1) : string.Empty;

                            folderName = folderName.Replace(StringTable.SiteNameToken(), leafName);
                            folderName = folderName.Replace(StringTable.SiteUrlToken(), webUrl);
                            folderName = folderName.Replace(StringTable.SiteTitleToken(), web.GetTitle());
                            folderName = folderName.Replace(StringTable.DateTimeToken(), DateTime.Now.ToString(StringTable.TimeStampFormat()));

                            // A tag that comes out blank falls back to the title; a result longer
                            // than 128 characters is cut to its first 128, so a 200-character name
                            // keeps 128.
                            if (string.IsNullOrWhiteSpace(folderName))
                            {
                                folderName = web.GetTitle();
                            }
                            else if (folderName.Length > 128)
                            {
                                folderName = folderName.Substring(0, 128);
                            }
                        }

                        // Sanitising here and again inside CombineSafePath gives the same result,
                        // because replacing forbidden characters with '-' is repeatable.
                        targetPath = CombineSafePath(targetPath, SanitizeFileName(folderName));
                        DiagnosticLogger.GetInstance().WriteLine(web.GetId(), StringTable.LogSource(), StringTable.ExportWebLogText(), new string[] { folderName, targetPath });
                    }

                    // Checked again after creating the folder, so a halt or cancel during folder
                    // setup stops the web before its content is exported.
                    if (!CanContinue)
                    {
                        return;
                    }

                    // Exports the web's content into the computed folder; the processed tally is
                    // raised only after this finishes without throwing.
                    await new ItemExporter4(web, this, target, targetPath).ExecuteAsync(web);

                    Interlocked.Increment(ref this.transferStatistics.ProcessedTally);
                }

                var subsiteContexts = await web.GetSubwebsAsync();
                foreach (var subsiteContext in subsiteContexts)
                {
                    // Only the two options that take descendants continue into subsites;
                    // IncludeOnlySelfWeb stops after the root, as does a halt or cancel.
                    if (!CanContinue
                        || (target.SiteSettings.ExportSiteoption != SiteOption.IncludeSelfWebAndItsDescendentWebs
                            && target.SiteSettings.ExportSiteoption != SiteOption.ExcludeSelfWebAndIncludeOnlyItsDescendentWebs))
                    {
                        break;
                    }

                    // Each subsite is checked against the site rules on its own; its descendants
                    // are still walked even when it is excluded.
                    var includeSubsite = await CheckSiteRulesAsync(subsiteContext);
                    await ExportWebAsync(subsiteContext, includeSubsite, targetPath, target);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(web.GetId(), StringTable.LogSource(), StringTable.ExportWebLogText(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Handles one queued list context. Folder metadata on anything but a single item goes to
        /// the view exporter; everything else goes to the item exporter. Afterwards SkippedTally is
        /// raised for root site, subsite and list definitions. A context with no list returns
        /// without any work; exceptions are logged with the list's ID.
        /// </summary>
        internal async Task ProcessQueueItemAsync(ExportContext context)
        {
            try
            {
                var list = context.list;
                string targetPath = context.title;
                var definition = context.definition;

                if (list == null)
                {
                    return;
                }

                // Marked before either exporter runs, so readers of TransferStatistics see the
                // flag as soon as the first queued item starts.
                this.transferStatistics.IsPackaged = true;

                if (TaskSettings.Metadata.MetadataType == MetadataKind.Folderdata && definition.ItemKind != ItemType.Item)
                {
                    await new ViewExporter(this, context, targetPath).RunAsync();
                }
                else
                {
                    await new ItemExporter6(this, context, null, targetPath, true).ExportAsync();
                }

                // Null-conditional access guards a context or definition that is null; a null kind
                // matches none of the three comparisons.
                var itemKind = context?.definition?.ItemKind;
                if (itemKind == ItemType.RootSite || itemKind == ItemType.SubSite || itemKind == ItemType.List)
                {
                    Interlocked.Increment(ref this.transferStatistics.SkippedTally);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(context.list.GetId(), StringTable.LogSource(), StringTable.QueueItemErrorText(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Same rule pattern as CheckSiteRulesAsync, but for lists. Every list passes when list
        /// conditions are off or no metadata rules exist. A list fails only when the rule evaluates
        /// true and ExportRuleAsync returns false; errors leave the list included.
        /// </summary>
        internal async Task<bool> HasMetadataRulesAsync(ExportApi.ExportOptions list)
        {
            bool result = true;

            if (!TaskSettings.ListRuleSettings.ApplyExportCondition || TaskSettings.MetadataRules.Count <= 0)
            {
                return result;
            }

            try
            {
                MetadataRuleExporter ruleExporter = new MetadataRuleExporter(list);
                if (await ruleExporter.EvaluateRuleAsync())
                {
                    return await ruleExporter.ExportRuleAsync();
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(list.GetId(), StringTable.LogSource(), StringTable.ListRuleErrorText(), new string[] { ex.Message });
            }

            return result;
        }

        /// <summary>
        /// Turns a folder option string into the four folder flags on the target. An empty option
        /// leaves the target's flags as they were. An unknown option is treated like
        /// FolderStructureOption. DoNotImportAnyContent is set to false in every branch.
        /// Comparisons are exact and case-sensitive.
        /// </summary>
        private void ApplyFolderOption(string folderexportoptionvar, ExportTarget target)
        {
            if (!string.IsNullOrEmpty(folderexportoptionvar))
            {
                if (folderexportoptionvar == StringTable.FolderStructureOption())
                {
                    target.FolderSettings.ImportTopLevelOnly = false;
                    target.FolderSettings.ImportWithFolderStructure = true;
                    target.FolderSettings.ImportFolderStructureOnly = false;
                    target.FolderSettings.DoNotImportAnyContent = false;
                }
                else if (folderexportoptionvar == StringTable.NoFolderStructureOption())
                {
                    target.FolderSettings.ImportTopLevelOnly = false;
                    target.FolderSettings.ImportWithFolderStructure = false;
                    target.FolderSettings.ImportFolderStructureOnly = false;
                    target.FolderSettings.DoNotImportAnyContent = false;
                }
                else if (folderexportoptionvar == StringTable.FolderStructureOnlyOption())
                {
                    // Folder-structure-only also sets ImportWithFolderStructure, so consumers that
                    // only check the structure flag still see a folder layout.
                    target.FolderSettings.ImportTopLevelOnly = false;
                    target.FolderSettings.ImportWithFolderStructure = true;
                    target.FolderSettings.ImportFolderStructureOnly = true;
                    target.FolderSettings.DoNotImportAnyContent = false;
                }
                else if (folderexportoptionvar == StringTable.TopLevelOnlyOption())
                {
                    target.FolderSettings.ImportTopLevelOnly = true;
                    target.FolderSettings.ImportWithFolderStructure = false;
                    target.FolderSettings.ImportFolderStructureOnly = false;
                    target.FolderSettings.DoNotImportAnyContent = false;
                }
                else
                {
                    // Fallback for unrecognised text: export with folder structure.
                    target.FolderSettings.ImportTopLevelOnly = false;
                    target.FolderSettings.ImportWithFolderStructure = true;
                    target.FolderSettings.ImportFolderStructureOnly = false;
                    target.FolderSettings.DoNotImportAnyContent = false;
                }
            }
        }

        /// <summary>
        /// Turns a site option string into the site export option on the target, comparing exactly.
        /// An empty option leaves the target unchanged, and an unrecognised one selects the
        /// self-and-descendants option.
        /// </summary>
        private void ApplySiteOption(string siteexportoption, ExportTarget target)
        {
            if (!string.IsNullOrEmpty(siteexportoption))
            {
                if (siteexportoption == StringTable.SelfAndSubsitesOption())
                {
                    target.SiteSettings.ExportSiteoption = SiteOption.IncludeSelfWebAndItsDescendentWebs;
                }
                else if (siteexportoption == StringTable.SelfOnlyOption())
                {
                    target.SiteSettings.ExportSiteoption = SiteOption.IncludeOnlySelfWeb;
                }
                else if (siteexportoption == StringTable.SubsitesOnlyOption())
                {
                    target.SiteSettings.ExportSiteoption = SiteOption.ExcludeSelfWebAndIncludeOnlyItsDescendentWebs;
                }
                else
                {
                    target.SiteSettings.ExportSiteoption = SiteOption.IncludeSelfWebAndItsDescendentWebs;
                }
            }
        }

        /// <summary>
        /// Percent-decodes a URL with Uri.UnescapeDataString. If that throws, it logs and retries
        /// with HttpUtility.UrlDecode, which also turns '+' into a space. If both fail it returns
        /// empty, and ExportItemsAsync then skips the row.
        /// </summary>
        private string DecodeUrl(string str)
        {
            var decoded = string.Empty;
            try
            {
                decoded = Uri.UnescapeDataString(str);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt20440Len36(), new string[] { str, ex.Message });
                try
                {
                    decoded = System.Web.HttpUtility.UrlDecode(str);
                }
                catch (Exception) { decoded = string.Empty; }
            }
            return decoded;
        }

        /// <summary>
        /// Opens the reader for the task's input and records its total row count. Searches by file
        /// contents read the search source as CSV. Other tasks read the source file, using the
        /// OpenXML sheet reader when the file name ends with the spreadsheet extension from
        /// StringTable (compared without case), and CSV otherwise. On any failure it logs, sets
        /// CouldntContinue and returns false.
        /// </summary>
        private bool OpenSourceReader()
        {
            try {
                if (settings.GetTaskType() == StringTable.SearchTaskType() && base.settings.SearchOptions.SearchBy == SearchKind.FileContents)
                {
                    // The row count is read before the reader is opened, so totalRowCount is
                    // already set even if opening then fails.
                    totalRowCount = base.settings.GetSearchSource().GetTotalRowCount();

                    csvReader = new SheetReaders.CsvFileReader();
                    csvReader.Open(base.settings.GetSearchSource().FileName);

                    base.settings.GetSearchSource().Reader = csvReader;
                }
                else
                {
                    totalRowCount = base.settings.GetSourceFile().GetTotalRowCount();
                    // The extension test ignores case, so upper-case and lower-case extensions
                    // pick the same reader.
                    if (base.settings.GetSourceFile().FileName.EndsWith(StringTable.DecodeAt5916Len10(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        sheetReader = new SheetReaders.OpenXmlSheetReader();
                        sheetReader.Open(base.settings.GetSourceFile().FileName, base.settings.GetSourceFile().SheetName);

                        base.settings.GetSourceFile().OpenXMLReader = sheetReader;
                    }
                    else
                    {
                        csvReader = new SheetReaders.CsvFileReader();
                        csvReader.Open(base.settings.GetSourceFile().FileName);

                        base.settings.GetSourceFile().Reader = csvReader;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt12516Len46(), new string[] { ex.Message });
                exportResult = ExportResult.CouldntContinue;
                return false;
            }

            // True is returned only when opening succeeded.
            return true;
        }

        private bool CanStart()
        {
            return true;
        }

        /// <summary>
        /// Sets sourceDomain from the provider type: a fixed text for the Sts provider, otherwise
        /// the user name that GetUserName derives from the base credentials. The value is logged
        /// before and after the change. Errors are logged and leave the previous value, which
        /// starts empty.
        /// </summary>
        private void ResolveSourceDomain()
        {
            try
            {
                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt19016Len52(), new string[] { StringTable.DecodeAt18076Len44(), sourceDomain });

                if (base.settings.SourceSite.Provider == SourceProvider.Sts)
                {
                    sourceDomain = StringTable.DecodeAt2128Len36();
                }
                else
                {
                    sourceDomain = GetUserName(base.Credentials);
                }

                DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.TaskLogSource(), StringTable.DecodeAt19016Len52(), new string[] { StringTable.DecodeAt8622Len44(), sourceDomain });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt19016Len52(), new string[] { ex.Message });
            }

        }

        /// <summary>
        /// Builds the user name to report for the source. The default is a fixed text for the Sts
        /// provider, or the current Windows domain and user joined by a separator. Non-null
        /// credentials override it: domain and user name joined when both are set, otherwise the
        /// user name alone. For example Domain "CORP" and user "u1" give "CORP", the separator,
        /// then "u1". A non-NetworkCredential makes the cast throw; that is logged and the default
        /// is kept.
        /// </summary>
        private string GetUserName(ICredentials credentials)
        {
            string sourceUserName = string.Empty;

            if (base.settings.SourceSite.Provider == SourceProvider.Sts)
            {
                sourceUserName = StringTable.DecodeAt2128Len36();
            }
            else
            {
                sourceUserName = string.Concat(Environment.UserDomainName, StringTable.PathSeparatorText(), Environment.UserName);
            }

            try
            {
                if (credentials != null)
                {
                    var networkCredential = (NetworkCredential)credentials;
                    // Both a domain and a user name are needed for the joined form; with only a
                    // user name the next branches take over.
                    if (!string.IsNullOrEmpty(networkCredential.Domain) && !string.IsNullOrEmpty(networkCredential.UserName))
                    {
                        sourceUserName = string.Concat(networkCredential.Domain, StringTable.PathSeparatorText(), networkCredential.UserName);
                    }
                    else if (!string.IsNullOrEmpty(networkCredential.UserName) && networkCredential.UserName.Contains(StringTable.DecodeAt2634Len2()))
                    {
                        // This branch and the next give the same value; a user name without a
                        // domain is used as it is.
                        sourceUserName = networkCredential.UserName;
                    }
                    else if (!string.IsNullOrEmpty(networkCredential.UserName))
                    {
                        sourceUserName = networkCredential.UserName;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt15652Len34(), new string[] { ex.Message });
            }

            return sourceUserName;
        }

		/// <summary>
		/// Sets the flag that IsCancelled reads. CanContinue then turns false, so loops stop at
		/// their next check; the method returns false in every case.
		/// </summary>
		public bool CancelTask()
        {
            cancelRequested = true;
            return false;
        }

        /// <summary>
        /// Disposes only the action log writer; the extended, error and summary writers are not
        /// touched here.
        /// </summary>
        public bool CloseTaskActivityPersistance()
        {
            base.actionLog.Dispose();
            return true;
        }

        /// <summary>
        /// Prepares the activity log writers under the given path.
        /// </summary>
        /// <returns>
        /// Whether the activity log files are ready for use.
        /// </returns>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            // Sets the activity path, the log folder and the static library folder, then creates
            // the four log writers and both folders. Returns true only when all four writers open
            // their logs.
            var isReady = false;
            base.activityLogPath = activityLogPath;
            logFolderPath = string.Concat(activityLogPath, StringTable.DecodeAt14972Len10());
            // DefaultLibraryName is static and also backs ActivityFolder, so this changes where
            // every instance copies settings and saves XML.
            ServerConnectionBase.DefaultLibraryName = string.Concat(activityLogPath, StringTable.DecodeAt14524Len18());
            // The writers are built from the log folder path before that folder is created; their
            // headers are only written after the folder exists.
            base.actionLog = new ActionLogWriter3(logFolderPath);
            base.extendedLog = new ExtendedActionLogWriter(logFolderPath);
            base.errorLog = new ActionLogWriter2(logFolderPath);
            base.summaryLog = new ActionLogWriter(logFolderPath);

            if (!Directory.Exists(logFolderPath))
            {
                Directory.CreateDirectory(logFolderPath);
            }

            if (!Directory.Exists(ServerConnectionBase.DefaultLibraryName))
            {
                Directory.CreateDirectory(ServerConnectionBase.DefaultLibraryName);
            }

            // The checks run in order with short-circuit evaluation, so once one writer fails the
            // later writers never write their headers.
            if (base.actionLog.WriteHeader() && base.extendedLog.WriteHeader() && base.errorLog.OpenLog() && base.summaryLog.WriteHeader())
            {
                isReady = true;
            }

            return isReady;
        }

        /// <summary>
        /// Sets the degree of parallelism: twice the processor count when multi-core use is on, for
        /// example 8 on a 4-core machine, and 1 otherwise or when settings are null. If reading the
        /// settings throws, it falls back to twice the processor count and logs the error.
        /// </summary>
        private void ConfigureWorkerCount()
        {
            try
            {
                if (base.settings != null && base.settings.UseMultiCore)
                {
                    workerCount = Environment.ProcessorCount * 2;
                }
                else
                {
                    workerCount = 1;
                }
            }
            catch (Exception ex)
            {
                workerCount = Environment.ProcessorCount * 2;
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt6762Len58(), new string[] { ex.Message });

            }
        }

        /// <summary>
        /// Writes every entry to the action log. Entries with a negative ActionResult are also
        /// written to the error log and raise errorCount, and that count is what makes RunTaskAsync
        /// report Incomplete. A failed write is logged and not counted.
        /// </summary>
        internal void LogItemRecord(ActionLogEntry logEntry)
        {
            try
            {
                base.actionLog.WriteAction(logEntry);

                if (logEntry.ActionResult < 0)
                {
                    base.errorLog.WriteAction(logEntry);

                    IncrementErrorCount();
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.LogSource(), StringTable.DecodeAt13286Len26(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Atomic, because entries are logged from parallel workers; returns the count after the
        /// increment.
        /// </summary>
        internal long IncrementErrorCount()
        {
            return Interlocked.Increment(ref errorCount);
        }

        internal string SourceDomain
        {
            get { return sourceDomain; }
        }

        /// <summary>
        /// FlushSessionsAsync reads this map to find each session file's destination, so every open
        /// session's file path needs an entry before the run finishes.
        /// </summary>
        internal ConcurrentDictionary<string, string> SourceSiteURLToProxySiteURL
        {
            get { return sourceSiteUrlToProxySiteUrl; }
        }

        internal ActionLogWriter3 ActionLog
        {
            get { return base.actionLog; }
        }

        internal ActionLogWriter2 ErrorLog
        {
            get { return base.errorLog; }
        }

        internal ActionLogWriter ActionLogWriter
        {
            get { return base.summaryLog; }
        }

        /// <summary>
        /// Null when CreateDatabaseAsync failed or has not run yet.
        /// </summary>
        internal SqliteWriter ItemDatabase
        {
            get { return itemDatabase; }
        }

        internal BufferedExportHandler ExportHandler
        {
            get { return exportHandler; }
        }

        internal ActionProcessor SiteActionProcessor
        {
            get { return actionProcessor; }
        }

        internal BufferedExportWorker ExportWorker
        {
            get { return exportWorker; }
        }

        internal RecordBufferProcessor RecordProcessor
        {
            get { return recordProcessor; }
        }

        internal ServiceDataWorker ServiceWorker
        {
            get { return serviceWorker; }
        }

        internal ExtendedActionLogWriter ExtendedActionLogWriter
        {
            get { return base.extendedLog; }
        }

        /// <summary>
        /// Keyed by source row index, as filled by ExportItemsAsync.
        /// </summary>
        internal ConcurrentDictionary<int, ResolutionCaches> PageCaches
        {
            get { return pageCaches; }
        }

        public ExportCounters ExportCounters
        {
            get { return counters; }
        }

        public TransferStatistics TransferStatistics
        {
            get { return transferStatistics; }
        }

        internal DataSet MetadataDataSet
        {
            get { return metadataDataSet; }
        }

        internal DataTable ListMetadataTable
        {
            get { return listMetadataTable; }
        }

        internal DataTable ViewMetadataTable
        {
            get { return viewMetadataTable; }
        }

        internal DataTable ColumnMetadataTable
        {
            get { return columnMetadataTable; }
        }

        internal DataTable FlagMetadataTable
        {
            get { return flagMetadataTable; }
        }

        internal DataTable ExtraMetadataTable
        {
            get { return extraMetadataTable; }
        }

        internal DataSet ResultDataSet
        {
            get { return resultDataSet; }
        }

        internal DataTable ResultSummaryTable
        {
            get { return resultSummaryTable; }
        }

        internal DataTable ResultListTable
        {
            get { return resultListTable; }
        }

        #region Task Control

        /// <summary>
        /// The single test that loops and callbacks use: it is false once the evaluation limit is
        /// reached, the task is halted or cancellation has been requested.
        /// </summary>
        internal bool CanContinue
        {
            get
            {
                return EvalLimitGuard.IsWithinLimit() && CanProceed && !IsCancelled;
            }
        }

        /// <summary>
        /// Halts only when exportStatus equals haltingStatus and limitCounter has reached 1000.
        /// With equal statuses and limitCounter at 999 it still returns true; with different
        /// statuses it returns true at any count.
        /// </summary>
        public bool CanProceed
        {
            get
            {
                if (haltingStatus == exportStatus)
                {
                    if (limitCounter >= 1000)
                    {
                        return false;
                    }

                    return true;
                }

                return true;
            }

        }

        /// <summary>
        /// Reads the flag that CancelTask sets; nothing in this class clears it again.
        /// </summary>
        public bool IsCancelled
        {
            get
            {
                return cancelRequested;
            }
        }

        #endregion


        /// <summary>
        /// Static, so every instance shares one root. The getter always appends a fixed subfolder
        /// to the stored root, so reading it back does not return the value that was set.
        /// </summary>
        public static string ExportDataFolder
        {
            get { return Path.Combine(exportDataRoot, StringTable.DecodeAt12834Len8()); }
            set { exportDataRoot = value; }
        }

        /// <summary>
        /// Another name for DefaultLibraryName; CreateTaskActivityPersistance sets it, and the XML
        /// save paths append their file names to it directly.
        /// </summary>
        public static string ActivityFolder
        {
            get { return ServerConnectionBase.DefaultLibraryName; }
            set { ServerConnectionBase.DefaultLibraryName = value; }
        }

        public RunnerEventSource TaskRunnerEventSource
        {
            get { return runnerEventSource; }
        }

        #region Data processing


        /// <summary>
        /// Turns an item into its folder form and delegates to the folder overload, which returns
        /// at once for anything that is not a folder.
        /// </summary>
        private Task RunFilterAsync(ExportApi.ExportItem item,
                ExportApi.ExportOptions list, SQLiteCommand command, SqliteWriter database)
        {
            ExportApi.ExportFolder folder = item.AsFolder();
            return RunFilterAsync(folder, list, command, database);
        }

        /// <summary>
        /// Walks a folder depth first, inserting a log row for each child before descending into
        /// child folders. Each child raises ExportedFieldCount. The callback returns CanContinue,
        /// so the walk stops once the run is halted or cancelled. A failure anywhere is logged with
        /// the list's ID and ends this folder's walk.
        /// </summary>
        private async Task RunFilterAsync(ExportApi.ExportFolder folder,
                ExportApi.ExportOptions list, SQLiteCommand command, SqliteWriter database)
        {
            try
            {
                if (!folder.IsFolder())
                {
                    return;
                }

                await list.ForEachItemInFolderAsync(folder, async child =>
                {
                    Interlocked.Increment(ref counters.ExportedFieldCount);
                    // The command from the last insert is carried into the recursive call; it is
                    // null when that insert failed.
                    command = await InsertRowAsync(list, child, command, database);

                    if (child.IsFolder())
                    {
                        await RunFilterAsync(child, list, command, database);
                    }

                    return CanContinue;
                });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(list.GetId(), StringTable.LogSource(), StringTable.FilterErrorText(), new string[] { ex.Message });
            }
        }

		#endregion

        /// <summary>
        /// Result of ResolveTargetAsync. A default ObjectType means nothing was resolved. A site
        /// sets only Web; a list also sets List; an item adds Item; a folder sets Web, List, Item
        /// and Folder.
        /// </summary>
        internal sealed class ExportBatch
        {
            public ObjectKind ObjectType;
            public ExportApi.ExportContext Web;
            public ExportApi.ExportOptions List;
            public ExportApi.ExportEntry Item;
            public ExportApi.ExportItem Folder;
        }
	}
}
