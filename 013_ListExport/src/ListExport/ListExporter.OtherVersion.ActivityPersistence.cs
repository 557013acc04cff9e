/*
 * Records an export task's activity as delimited text files and an XML schema document, and tracks
 * retry and progress state for the task. CreateTaskActivityPersistance creates two folders under a
 * log path and opens Unicode writers for a row file, a version file and a metadata file, plus two
 * more when pathWinSharePoint matches one particular value, writing a header line to most of them.
 * The Write methods each append one delimited row and flush, and skip quietly when their writer is
 * null; CloseTaskActivityPersistance then flushes and releases the writers, so it must follow a
 * successful Create. BuildSchema builds the DataSet that AddListRow fills once per list and
 * SaveXmlReport serializes. Shared fields such as result, activityMessage and publisherUrl feed
 * several row writers, and ResetExportState sets them back before an export.
 */
namespace ListExport {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Text;
    using System.Xml;
    using Logging;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SPListX.Exporting.Model;
    using ExportContracts;

    public partial class ListExporter : ExporterBase, IExportTask, IExportContext {
        /// <summary>
        /// Returns true only after every writer is open and its header is written. Any exception,
        /// such as a path or permission error, is logged with its message and gives false. Writers
        /// opened before the failure stay assigned.
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath) {
            bool success = false;

            try {
                // The two folder paths are built by plain concatenation, not Path.Combine, so any
                // separator between them must come from activityLogPath or from the suffix
                // strings.
                points = activityLogPath;
                listInfo = activityLogPath + ExportStrings.avb();
                mapsOutput = activityLogPath + ExportStrings.avc();

                // Directory.CreateDirectory also creates missing parent folders and does nothing
                // when the folder already exists. The Exists check only skips that call.
                if (!Directory.Exists(listInfo))
                    Directory.CreateDirectory(listInfo);

                if (!Directory.Exists(mapsOutput))
                    Directory.CreateDirectory(mapsOutput);

                // An empty delimiter setting falls back to a default token. Each row writer below
                // repeats this fallback, so rows use the same token as the header as long as the
                // setting does not change between calls.
                string tokenizer = __nf776f51e76bf0b3817de4de5.GetListDelimiter();
                if (tokenizer == String.Empty) {
                    tokenizer = ExportStrings.aee();
                }

                // The file is opened with append set to false, so an earlier file with the same
                // name is overwritten. The header holds 14 formatted column names. They match, in
                // order, the 14 values that WriteCompletedItem writes.
                rowIndex = new StreamWriter(listInfo + ExportStrings.avd(), false, Encoding.Unicode);
                rowIndex.WriteLine(string.Concat(new string[] {
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ave()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.asi()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avf()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avg()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avh()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ask()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avi()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avj()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avk()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atb()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atc()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avl()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atz()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.abl())}));

                // Flushing right after the header puts it on disk at once, so the file has its
                // header even if the process stops before Close runs.
                rowIndex.Flush();

                // The version file header is the row header without one column (13 names). This
                // matches WriteItemSummary, which leaves out exportPass.
                versionIndex = new StreamWriter(listInfo + ExportStrings.avm(), false, Encoding.Unicode);
                versionIndex.WriteLine(string.Concat(new string[] {
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ave()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.asi()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avf()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avg()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avh()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ask()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avi()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avj()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avk()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atb()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atc()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avl()), tokenizer,
                                FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.abl())}));

                versionIndex.Flush();

                // The metadata file gets no header here. Setting firstHeaderWrite makes
                // WriteRowToCsv build the header from the columns of the first DataRow it
                // receives, because those columns are only known at that point.
                info = new StreamWriter(listInfo + ExportStrings.avn(), false, Encoding.Unicode);
                firstHeaderWrite = true;
                info.Flush();

                // The upload and log files exist only in this mode. CloseTaskActivityPersistance
                // tests the same condition before touching them, and WriteFieldActivity writes
                // only when UploadFile is non-null.
                if (pathWinSharePoint == ExportStrings.й()) {
                    UploadFile = new StreamWriter(listInfo + ExportStrings.avo(), false, Encoding.Unicode);
                    UploadFile.WriteLine(string.Concat(new string[] {
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ave()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avp()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avf()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avg()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.ask()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avq())}));
                    UploadFile.Flush();

                    // This log file is the one that CloseTaskActivityPersistance later copies to
                    // the path in CurrentStep.
                    logWriter = new StreamWriter(listInfo + ExportStrings.ava(), false, Encoding.Unicode);
                    logWriter.WriteLine(string.Concat(new string[] {
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.Ф()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.abs()), tokenizer,
                                    FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.avr())}));
                    logWriter.Flush();
                }
                success = true;
            }
            catch (Exception exc) {
                success = false;
                // Only the exception message is logged; the stack trace is dropped.
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.avs(),
                    ExportStrings.avt(),
                    exc.Message);
            }

            return success;
        }

        /// <summary>
        /// Flushes, closes and clears each writer, then drops the folder map and disposes two other
        /// shared resources. No field is null-checked, so calling this without a successful Create,
        /// or calling it twice, throws NullReferenceException at the first Flush. The method
        /// returns true or throws.
        /// </summary>
        public bool CloseTaskActivityPersistance() {
            rowIndex.Flush();
            rowIndex.Close();
            rowIndex.Dispose();
            rowIndex = null;

            versionIndex.Flush();
            versionIndex.Close();
            versionIndex.Dispose();
            versionIndex = null;

            info.Flush();
            info.Close();
            info.Dispose();
            info = null;

            mapToGetFolderNames = null;

            // streamedFiles and resultsSet are disposed together with the writers, so both must be
            // non-null when this runs.
            streamedFiles.Dispose();
            streamedFiles = null;

            resultsSet.Dispose();
            resultsSet = null;

            if (pathWinSharePoint == ExportStrings.й()) {
                UploadFile.Flush();
                UploadFile.Close();
                UploadFile.Dispose();
                UploadFile = null;

                // logWriter is closed before the copy below. This ensures its buffered lines are
                // in the file and that no open write handle blocks opening the file for reading.
                logWriter.Flush();
                logWriter.Close();
                logWriter.Dispose();
                logWriter = null;

                if (pathWinSharePoint == ExportStrings.й()) {
                    // The metadata export folder is created here only when the settings ask for a
                    // metadata file.
                    if (ExportSettings.Metadata.CreateMetadataFile) {
                        if (!Directory.Exists(ExportSettings.Metadata.MetadataFileExportPath)) {
                            Directory.CreateDirectory(ExportSettings.Metadata.MetadataFileExportPath);
                        }
                    }
                    // The log file is copied only when CurrentStep holds a path. FileMode.Create
                    // overwrites any file already there.
                    if (!string.IsNullOrEmpty(CurrentStep)) {
                        using (var input = new FileStream(listInfo + ExportStrings.ava(), FileMode.Open, FileAccess.Read)) {
                            using (var outputStream = new FileStream(CurrentStep, FileMode.Create)) {
                                input.CopyTo(outputStream);
                            }
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Retry is refused only when the latest result equals the tracked result and that result
        /// has repeated at least 1000 times in a row. For example, after result -700 has been
        /// counted 1000 times, this gives false; if the next result is any other code, it gives
        /// true again.
        /// </summary>
        public bool RetryAllowed {
            get {
                if (currentResult == result) {
                    if (attemptsToSPUpload >= 1000)
                        return false;
                    else
                        return true;
                } else {
                    return true;
                }
            }
        }

        /// <summary>
        /// Counts repeated connection failures with the same result and resets the count otherwise.
        /// </summary>
        public void UpdateRetryCounter() {
            int result = this.result;

            // Only these four negative codes build up a repeat count. For the sequence -700, -700,
            // -700, the counter reads 0, 1, 2. The first -700 only starts tracking it, and a
            // following -702 sets the counter back to 0 and tracks -702 instead.
            switch (result) {
                case -704:
                case -703:
                case -702:
                case -700:
                    {
                        if (currentResult == this.result) {
                            attemptsToSPUpload++;
                        } else {
                            attemptsToSPUpload = 0;
                            currentResult = this.result;
                        }
                    }
                    break;
                // Any other result clears the count and becomes the tracked result. RetryAllowed
                // therefore stays true until one of the four codes repeats.
                default:
                    {
                        attemptsToSPUpload = 0;
                        currentResult = this.result;
                    }
                    break;
            }
        }

        public bool IsRunning {
            get {
                return running;
            }
        }

        /// <summary>
        /// The raw total is used as the denominator when CompletedWeight computes
        /// PercentageOfCompletion.
        /// </summary>
        public double TotalWeight {
            get {
                return totalDataVolume;
            }
            set {
                totalDataVolume = value;
            }
        }

        /// <summary>
        /// Each assignment recalculates PercentageOfCompletion. Setting TotalWeight does not, so
        /// the total should be set before progress is reported.
        /// </summary>
        public double CompletedWeight {
            get {
                return currentDataVolume;
            }
            set {
                currentDataVolume = value;

                try {
                    // The ratio is rounded to two decimals, then scaled to a whole percent. For
                    // example, 37 of 80 gives 0.4625, which rounds to 0.46 and yields 46.
                    // Math.Round rounds midpoints to even by default, so 0.125 becomes 0.12 and
                    // yields 12.
                    if (CompletedWeight >= 0 && CompletedWeight <= TotalWeight && TotalWeight > 0) {
                        PercentageOfCompletion = (int)(System.Math.Round(CompletedWeight / TotalWeight, 2) * 100);
                    } else {
                        PercentageOfCompletion = 100;
                    }
                }
                catch (Exception) {
                    PercentageOfCompletion = 0;
                }
            }
        }

        /// <summary>
        /// Appends one row for the current item to the row file. If the item counts as failed, it
        /// also writes a version row and a summary row and updates the retry counter. In every case
        /// it then saves the report and clears the per-item message and buffer.
        /// </summary>
        void WriteCompletedItem() {
            try {
                string tokenizerToken = __nf776f51e76bf0b3817de4de5.GetListDelimiter();

                if (tokenizerToken == String.Empty) {
                    tokenizerToken = ExportStrings.aee();
                }

                // publisherUrl is normalized here by removing a fixed substring, and null becomes
                // empty. WriteItemSummary, called below, calls Replace on it directly and so needs
                // the non-null value.
                if (!string.IsNullOrEmpty(publisherUrl)) {
                    publisherUrl = publisherUrl.Replace(ExportStrings.auv(), "");
                } else {
                    publisherUrl = string.Empty;
                }

                if (rowIndex != null) {

                    // Argument 0 is the delimiter, and the 14 formatted values follow in the same
                    // order as the header built in CreateTaskActivityPersistance. Adding or moving
                    // a value requires the same change to that header.
                    rowIndex.WriteLine(ExportStrings.aux(), tokenizerToken,
                                    FieldNameResolver.ValueFormatter.sfiqp(activityTime), FieldNameResolver.ValueFormatter.sfiqp(siteUrl),
                                    FieldNameResolver.ValueFormatter.sfiqp(ListRootUrl), FieldNameResolver.ValueFormatter.sfiqp(webRelativeUrl),
                                    FieldNameResolver.ValueFormatter.sfiqp(strExportedFilesPath), FieldNameResolver.ValueFormatter.sfiqp(exportPath),
                                    FieldNameResolver.ValueFormatter.sfiqp(publisherUrl), FieldNameResolver.ValueFormatter.sfiqp(statusText),
                                    FieldNameResolver.ValueFormatter.sfiqp(result), FieldNameResolver.ValueFormatter.sfiqp(activityMessage),
                                    FieldNameResolver.ValueFormatter.sfiqp(resultCode), FieldNameResolver.ValueFormatter.sfiqp(lastResponse),
                                    FieldNameResolver.ValueFormatter.sfiqp(exportPass), FieldNameResolver.ValueFormatter.sfiqp(activityState));

                    rowIndex.Flush();

                    // An item counts as failed when result is negative, or when there is a message
                    // whose resultCode does not start with a given prefix. For example, result
                    // -703 always counts as failed, while result 0 with an empty message does not.
                    if (result < 0 || (activityMessage != string.Empty && !resultCode.StartsWith(ExportStrings.auy()))) {
                        failedCount++;
                        errorCount++;

                        WriteItemSummary();
                        WriteSummaryRow();
                        UpdateRetryCounter();
                    }
                    // The fixed message is set only for the SaveReport call and cleared
                    // afterwards. The buffer is replaced with a new one so that the next item
                    // starts with nothing carried over.
                    exportResult = ExportResult.Incomplete;
                    activityMessage = ExportStrings.aup();
                    SaveReport();
                    activityMessage = string.Empty;
                    activityBuffer = new StringBuilder();
                }
            }
            catch (Exception e) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.atg(),
                    ExportStrings.auz(),
                    e.Message);
            }
        }

        /// <summary>
        /// Writes the version-file row from the same shared fields as WriteCompletedItem, except
        /// exportPass, giving 13 values that match that file's header. An exception, including a
        /// null publisherUrl, is logged rather than thrown.
        /// </summary>
        void WriteItemSummary() {
            try {
                string tokenizerToken = __nf776f51e76bf0b3817de4de5.GetListDelimiter();

                if (tokenizerToken == String.Empty) {
                    tokenizerToken = ExportStrings.aee();
                }

                if (versionIndex != null) {
                    versionIndex.WriteLine(ExportStrings.auu(), tokenizerToken,
                                    FieldNameResolver.ValueFormatter.sfiqp(activityTime), FieldNameResolver.ValueFormatter.sfiqp(siteUrl),
                                    FieldNameResolver.ValueFormatter.sfiqp(ListRootUrl), FieldNameResolver.ValueFormatter.sfiqp(webRelativeUrl),
                                    FieldNameResolver.ValueFormatter.sfiqp(strExportedFilesPath), FieldNameResolver.ValueFormatter.sfiqp(exportPath),
                                    FieldNameResolver.ValueFormatter.sfiqp(publisherUrl.Replace(ExportStrings.auv(), "")), FieldNameResolver.ValueFormatter.sfiqp(statusText),
                                    FieldNameResolver.ValueFormatter.sfiqp(result), FieldNameResolver.ValueFormatter.sfiqp(activityMessage),
                                    FieldNameResolver.ValueFormatter.sfiqp(resultCode), FieldNameResolver.ValueFormatter.sfiqp(lastResponse),
                                    FieldNameResolver.ValueFormatter.sfiqp(activityState));

                    versionIndex.Flush();
                }
            }
            catch (Exception e) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.atg(),
                    ExportStrings.auw(),
                    e.Message);
            }
        }

        /// <summary>
        /// Writes one metadata row. Each column value is formatted and followed by the delimiter,
        /// and the file name comes last, so every line has one more field than the table has
        /// columns. A null writer or row is skipped.
        /// </summary>
        void WriteRowToCsv(DataRow metaData, string flNm) {
            try {
                string tokenizerToken = __nf776f51e76bf0b3817de4de5.GetListDelimiter();

                if (tokenizerToken == String.Empty) {
                    tokenizerToken = ExportStrings.aee();
                }

                if (info != null && metaData != null) {
                    // The header is taken from the first row's table only. Rows from later tables
                    // with other columns are written under that first header without a check.
                    if (firstHeaderWrite) {
                        foreach (DataColumn each in metaData.Table.Columns) {
                            info.Write(FieldNameResolver.ValueFormatter.sfiqp(each.ColumnName) + tokenizerToken);
                        }
                        info.WriteLine(FieldNameResolver.ValueFormatter.sfiqp(ExportStrings.atb()));
                        firstHeaderWrite = false;
                    }

                    foreach (DataColumn dc in metaData.Table.Columns) {
                        info.Write(FieldNameResolver.ValueFormatter.sfiqp(metaData[dc]) + tokenizerToken);
                    }
                    info.WriteLine(FieldNameResolver.ValueFormatter.sfiqp(flNm));
                    info.Flush();
                }
            }
            catch (Exception e) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.atg(),
                    ExportStrings.aut(),
                    e.Message);
            }
        }

        /// <summary>
        /// Writes the six-field upload row that matches the upload header. UploadFile is non-null
        /// only in the mode where CreateTaskActivityPersistance opens it.
        /// </summary>
        void WriteFieldActivity() {
            try {
                string tokenizerToken = __nf776f51e76bf0b3817de4de5.GetListDelimiter();

                if (tokenizerToken == String.Empty) {
                    tokenizerToken = ExportStrings.aee();
                }

                if (UploadFile != null) {
                    UploadFile.WriteLine(ExportStrings.aur(), tokenizerToken,
                                    FieldNameResolver.ValueFormatter.sfiqp(activityTime), FieldNameResolver.ValueFormatter.sfiqp(webTitle),
                                    FieldNameResolver.ValueFormatter.sfiqp(ListRootUrl), FieldNameResolver.ValueFormatter.sfiqp(webRelativeUrl),
                                    FieldNameResolver.ValueFormatter.sfiqp(exportPath), FieldNameResolver.ValueFormatter.sfiqp(itemCount));
                    UploadFile.Flush();
                }
            }
            catch (Exception e) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.atg(),
                    ExportStrings.aus(),
                    e.Message);
            }
        }

        /// <summary>
        /// Suffix is first set to the process account's domain and user name joined by a separator,
        /// and that value is logged. It is then replaced by a fixed value for one provider, or by
        /// the user taken from credentials otherwise.
        /// </summary>
        void ResolveUserIdentity() {
            Suffix = string.Concat(System.Environment.UserDomainName, ExportStrings.ι(), System.Environment.UserName);
            try {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.abp(),
                    ExportStrings.auk(),
                    new object[]{
                        ExportStrings.aul(),
                        Suffix});

                if (ExportSettings.SourceSite.Provider == StsProvider.Office365) {
                    Suffix = ExportStrings.aum();
                } else {
                    Suffix = GetCredentialUser(credentials);
                }
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.abp(),
                    ExportStrings.auk(),
                    new object[]{
                        ExportStrings.aun(),
                        Suffix});
            }
            catch (Exception e) {
                // When resolution fails, Suffix keeps whatever was last assigned, which is usually
                // the process account value set before the try.
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.Я(),
                    ExportStrings.auo(),
                    e.Message);
            }
            finally {
                // The finally block always passes Suffix to ExportFilter, even after a failed
                // resolution. Errors from that call are logged on their own, so they never leave
                // this method.
                try {
                    ExportFilter.__n2cdc942ab7dead876c714357(Suffix, ExportStrings.aup());
                }
                catch (Exception e) {
                    ExportLogger.GetLogger().WriteToLog(
                        ExportStrings.Я(),
                        ExportStrings.auo(),
                        new object[]{
                            ExportStrings.auq(),
                            e.Message});
                }
            }
        }

        /// <summary>
        /// Before export is going to begin, This method will initiate the Information variable to 0.
        /// </summary>
        void ResetExportState() {
            totalBytes = 0;
            exportedBytes = 0;
            totalItems = 0;
            exportedItems = 0;
            totalFiles = 0;
            exportedFileCount = 0;
            totalFolders = 0;
            exportedFolderCount = 0;
            totalVersions = 0;
            exportedVersions = 0;
            totalAttachments = 0;
            exportedAttachments = 0;
            skippedItems = 0;
            failedCount = 0;
            strExportedFilesPath = "";
            exportPass = 1;
            activityState = ExportStrings.auj();
            exportResult = ExportResult.Incomplete;
            activityMessage = "";
            resultCode = "";
            lastRequest = "";
            lastResponse = "";
            strExportedFilesPath = "";
            exportPass = 1;
            activityState = ExportStrings.auj();
            currentFileName = "";
            // New lists are created instead of clearing the old ones, so any code still holding
            // the earlier lists keeps their contents.
            ViewList = new List<ListViewInformation>();
            exportedFolders = new List<string>();
            // activityTime is captured once per reset in local time. It becomes the first column
            // of every row written until the next reset.
            activityTime = DateTime.Now;
            statusText = "";
            publisherUrl = "";
            TimeZoneId = string.Empty;
        }

        /// <summary>
        /// Computes overall progress and passes a status update to ExportFilter; no file is written
        /// here. Any error is logged and not rethrown.
        /// </summary>
        void ExportToFile() {
            string targetPath = "";
            try {
                if (IsEnabled) {
                    // Overall progress is the weight of the finished lists plus the current list's
                    // share. For example, listWeight 20, completedLists 2, PercentageOfCompletion
                    // 50 and totalLists 5 give 40 + 10 = 50.
                    overallProgress = listWeight * completedLists + (double)PercentageOfCompletion / (double)totalLists;
                }

                // The reported target is chosen in this order: the export path when physical files
                // are exported, then the current file's name, and finally the metadata export
                // folder.
                if (ExportSettings.FileOptions.ExportPhysicalFile) {
                    targetPath = exportPath;
                } else if (currentFile != null && currentFile.FileName != null) {
                    targetPath = currentFile.FileName;
                } else {
                    targetPath = ExportSettings.Metadata.MetadataFileExportPath;
                }

                // In this mode, the overload that also reports total and completed list counts is
                // used.
                if (pathWinSharePoint == ExportStrings.й()) {
                    ExportFilter.OnTaskRunnerStatusUpdate(searchStatus, ListRootUrl, targetPath, PercentageOfCompletion, (int)overallProgress,
                        currentItemName, currentOperation, (ulong)totalLists, (ulong)completedLists, itemsProcessed, itemsFailed, elapsedTime);
                } else {
                    ExportFilter.OnTaskRunnerStatusUpdate(searchStatus, ListRootUrl, targetPath, PercentageOfCompletion, (int)overallProgress,
                        currentItemName, currentOperation, itemsProcessed, itemsFailed, elapsedTime);
                }
            }
            catch (Exception e) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.abp(),
                    ExportStrings.aui(),
                    e.Message);
            }
        }

        /// <summary>
        /// Returns null until BuildSchema has run.
        /// </summary>
        public DataSet ExportDataSet {
            get {
                return schemaDataSet;
            }
        }

        /// <summary>
        /// Builds a parent table keyed on its first column and four child tables linked to it
        /// through nested relations. WriteXml therefore writes each child row inside its parent
        /// list element. Columns mapped as Attribute become XML attributes, and columns mapped as
        /// Hidden are left out of the XML.
        /// </summary>
        void BuildSchema() {
            schemaDataSet = new DataSet(ExportStrings.atn());

            listDoc = new DataTable(ExportStrings.aqx());
            listDoc.Columns.Add(new DataColumn(ExportStrings.ato(), typeof(System.String), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atp(), typeof(System.Boolean), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atq(), typeof(System.Boolean), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atr(), typeof(System.Boolean), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.ats(), typeof(System.Boolean), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.att(), typeof(System.String), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atu(), typeof(System.String), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atv(), typeof(System.Int32), "", MappingType.Attribute));
            listDoc.Columns.Add(new DataColumn(ExportStrings.atw(), typeof(System.Boolean), "", MappingType.Attribute));

            folderPriority = new DataTable(ExportStrings.atx());
            folderPriority.Columns.Add(new DataColumn(ExportStrings.aty(), typeof(System.String), "", MappingType.Hidden));
            folderPriority.Columns.Add(new DataColumn(ExportStrings.ato(), typeof(System.String), "", MappingType.Attribute));
            folderPriority.Columns.Add(new DataColumn(ExportStrings.atz(), typeof(System.String), "", MappingType.Attribute));

            listRepresentation = new DataTable(ExportStrings.aua());
            listRepresentation.Columns.Add(new DataColumn(ExportStrings.aty(), typeof(System.String), "", MappingType.Hidden));
            listRepresentation.Columns.Add(new DataColumn(ExportStrings.ato(), typeof(System.String), "", MappingType.Attribute));
            listRepresentation.Columns.Add(new DataColumn(ExportStrings.atz(), typeof(System.String), "", MappingType.Attribute));
            listRepresentation.Columns.Add(new DataColumn(ExportStrings.У(), typeof(System.Boolean), "", MappingType.Attribute));
            listRepresentation.Columns.Add(new DataColumn(ExportStrings.aub(), typeof(System.Boolean), "", MappingType.Attribute));

            columnRuleTable = new DataTable(ExportStrings.κ());
            columnRuleTable.Columns.Add(new DataColumn(ExportStrings.aty(), typeof(System.String), "", MappingType.Hidden));
            columnRuleTable.Columns.Add(new DataColumn(ExportStrings.ato(), typeof(System.String), "", MappingType.Attribute));
            columnRuleTable.Columns.Add(new DataColumn(ExportStrings.auc(), typeof(System.Boolean), "", MappingType.Attribute));

            // Unlike the other child tables, this table maps its parent-key column as Attribute,
            // so the key also appears in its XML elements.
            listViewWrapper = new DataTable(ExportStrings.aud());
            listViewWrapper.Columns.Add(new DataColumn(ExportStrings.aty(), typeof(System.String), "", MappingType.Attribute));
            listViewWrapper.Columns.Add(new DataColumn(ExportStrings.ato(), typeof(System.String), "", MappingType.Attribute));
            listViewWrapper.Columns.Add(new DataColumn(ExportStrings.atz(), typeof(System.String), "", MappingType.Attribute));
            listViewWrapper.Columns.Add(new DataColumn(ExportStrings.atb(), typeof(System.String), "", MappingType.Attribute));

            schemaDataSet.Tables.Add(listDoc);
            schemaDataSet.Tables.Add(listRepresentation);
            schemaDataSet.Tables.Add(columnRuleTable);
            schemaDataSet.Tables.Add(folderPriority);
            schemaDataSet.Tables.Add(listViewWrapper);

            // The primary key is what allows Rows.Find in AddListRow to look up a list by its
            // first column.
            listDoc.PrimaryKey = new DataColumn[] { listDoc.Columns[ExportStrings.ato()] };

            // Passing true creates constraints, so adding a child row whose key is not already in
            // listDoc throws. AddListRow therefore adds the parent row before any child rows.
            DataRelation dataRel1 = new DataRelation(ExportStrings.aue(), listDoc.Columns[ExportStrings.ato()], listRepresentation.Columns[ExportStrings.aty()], true);
            dataRel1.Nested = true;

            DataRelation dataRel2 = new DataRelation(ExportStrings.auf(), listDoc.Columns[ExportStrings.ato()], columnRuleTable.Columns[ExportStrings.aty()], true);
            dataRel2.Nested = true;

            DataRelation dataRel3 = new DataRelation(ExportStrings.aug(), listDoc.Columns[ExportStrings.ato()], folderPriority.Columns[ExportStrings.aty()], true);
            dataRel3.Nested = true;

            DataRelation dataRel4 = new DataRelation(ExportStrings.auh(), listDoc.Columns[ExportStrings.ato()], listViewWrapper.Columns[ExportStrings.aty()], true);
            dataRel4.Nested = true;

            schemaDataSet.Relations.Add(dataRel1);
            schemaDataSet.Relations.Add(dataRel2);
            schemaDataSet.Relations.Add(dataRel3);
            schemaDataSet.Relations.Add(dataRel4);
        }

        /// <summary>
        /// For a list not seen before, adds the parent row, then its child rows, then commits all
        /// tables. For a known list, it only overwrites the parent row's values and leaves its
        /// child rows as they are. Errors are logged, not thrown.
        /// </summary>
        void AddListRow(RemoteSiteModel.DocumentEntry exportListContent) {
            try {
                DataRow drExists = listDoc.Rows.Find(exportListContent.GetFullUrl());
                if (drExists == null) {
                    // Values are assigned by position, so their order must follow the column order
                    // set in BuildSchema.
                    listDoc.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    exportListContent.__n9adad7cd7c18e76640cc5020(),
                                                    exportListContent.__ne8c9393ff2519c6b3e0ef511(),
                                                    exportListContent.rlHaW(),
                                                    exportListContent.__n1c5b1d8e326d96069b1abf1a(),
                                                    true,
                                                    Prefix,
                                                    exportListContent.__n44743630dc4ac83e8f128480(),
                                                    exportListContent.gZyGOZ()});

                    // Column rows are added only when the metadata-column option is not its
                    // default. With ExportSelected, each selected name is recorded. A name with no
                    // mapping gets a fallback type and the flag false; a mapped name gets the flag
                    // true.
                    if (ExportSettings.Metadata.ExportMetadataColumns != default(MetadataOptions.ExportMetadataColumnsOptions)) {
                        RemoteSiteModel.FieldMapping myColumn = null;
                        if (ExportSettings.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportSelected) {
                            foreach (string fieldName in columnSelection.bwr.Keys) {
                                myColumn = columnSelection.bwr[fieldName];
                                if (myColumn == null) {
                                    listRepresentation.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    fieldName,
                                                    ExportStrings.ati(),
                                                    false});
                                } else {
                                    listRepresentation.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    myColumn.BYp5WZ(),
                                                    myColumn.GetFieldTypeName(),
                                                    true});
                                }
                            }
                        } else {
                            // Otherwise, every field in the full selection list is recorded with
                            // the flag true.
                            foreach (RemoteSiteModel.FieldMapping cm in columnSelection.bwq) {
                                listRepresentation.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    cm.BYp5WZ(),
                                                    cm.GetFieldTypeName(),
                                                    true});
                            }
                        }
                    }

                    ExportLogger.GetLogger().WriteToLog(
                        ExportStrings.abp(),
                        ExportStrings.atj(),
                        ExportStrings.atk());
                    // Every field of the list is recorded with its display name and type name,
                    // with no filtering.
                    foreach (RemoteSiteModel.FieldMapping clmn in (CollectionBase)exportListContent.GetListFields()) {
                        folderPriority.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    clmn.GetDisplayName(),
                                                    clmn.GetFieldTypeName()});
                    }
                    ExportLogger.GetLogger().WriteToLog(
                        ExportStrings.abp(),
                        ExportStrings.atj(),
                        ExportStrings.atl());

                    // When export conditions apply, each configured field is recorded only if its
                    // display name matches none of ExportConfig's list fields. The match ignores
                    // case and uses the invariant culture.
                    if (ExportSettings.ListRuleSettings.ApplyExportCondition) {
                        foreach (FieldNameCollection eachField in ExportSettings.FieldNameCollection) {
                            bool typeFound = false;
                            foreach (object eachObject in (CollectionBase)ExportConfig.GetListFields()) {
                                if (string.Equals(((RemoteSiteModel.FieldMapping)eachObject).GetDisplayName(), eachField.DisplayName, StringComparison.InvariantCultureIgnoreCase)) {
                                    typeFound = true;
                                }
                            }

                            if (!typeFound) {
                                listViewWrapper.Rows.Add(new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    eachField.DisplayName,
                                                    eachField.FieldType,
                                                    ExportStrings.atm()});
                            }
                        }
                    }

                    // AcceptChanges marks the newly added rows as Unchanged in every table, so
                    // later change tracking starts from this state.
                    listDoc.AcceptChanges();
                    listRepresentation.AcceptChanges();
                    columnRuleTable.AcceptChanges();
                    folderPriority.AcceptChanges();
                    listViewWrapper.AcceptChanges();

                    drExists = null;
                } else {
                    // Only the parent row's values are replaced. The rows added to the child
                    // tables for this list are not rebuilt.
                    drExists.ItemArray = new object[] {
                                                    exportListContent.GetFullUrl(),
                                                    exportListContent.__n9adad7cd7c18e76640cc5020(),
                                                    exportListContent.__ne8c9393ff2519c6b3e0ef511(),
                                                    exportListContent.rlHaW(),
                                                    exportListContent.__n1c5b1d8e326d96069b1abf1a(),
                                                    true,
                                                    Prefix
                                                };
                    listDoc.AcceptChanges();
                    drExists = null;
                }
            } catch (Exception exc) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.abp(),
                    ExportStrings.atj(),
                    exc.Message);
            }
        }

        /// <summary>
        /// Writes the whole schema DataSet as UTF-16 XML to a fixed file name under mapsOutput.
        /// Creating the writer replaces any existing file with that name. Errors are logged, not
        /// thrown.
        /// </summary>
        void SaveXmlReport() {
            XmlTextWriter xmltextwriter = null;
            try {
                xmltextwriter = new XmlTextWriter(mapsOutput + ExportStrings.atf(), System.Text.Encoding.Unicode);
                schemaDataSet.WriteXml(xmltextwriter);
            }
            catch (Exception exc) {
                ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.atg(),
                    ExportStrings.ath(),
                    exc.Message);
            } finally {
                // The finally block flushes and closes the writer even when WriteXml throws, which
                // releases the file. If the writer could not be created, it is still null and
                // nothing is closed.
                if (xmltextwriter != null) {
                    xmltextwriter.Flush();
                    xmltextwriter.Close();
                    xmltextwriter = null;
                }
            }
        }
    }
}
