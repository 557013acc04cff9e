/*
 * Writes per-item rows to the counter, main, short and failure CSV logs, keeps the progress record
 * up to date, and tallies each imported, linked, oversized or failed item into counter fields
 * shared with the rest of the partial class. The Count* and Process* methods add to those counters
 * and size totals and write tree and activity entries through _migrationLogger and _logEntry.
 * ReportProgress later reads the same counters to work out a percentage and the texts it passes to
 * ExportCanceller.UpdateProgressBarRecord. UpdateListFillInFields builds field-update markup and
 * sends it through the SharePoint Lists web service, and LoadAudiences fills a lower-case keyed
 * audience dictionary. Most methods catch every exception and write it to
 * ErrorLog.ActiveErrorLogWriter rather than rethrowing, so a logging or counting failure does not
 * stop the import.
 */
namespace App.Importing
{
    #region << Using >>

    using System;
    using System.IO;
    using System.Data;
    using System.Linq;
    using System.Xml;
    using System.Web;
    using Pelvera.Dockit.Importing;
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Dockit.Importing.Model;
    using Pelvera.Dockit.Importing.ProcessManagement;
    using System.Text;
    using System.IO.Compression;
    using Microsoft.Win32;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Net;
    using Pelvera.Dockit.Importing.DocKITListManagement12;
    using Export.Data;

    #endregion << Using >>

    /// <summary>
    /// SharePoint Importing global class
    /// </summary>
    /// <remarks>
    /// You should not call public methods, properties and fields in this class in custom files considered unless 
    /// documented public. Some methods, properties and fields are made public only for the purpose of internal 
    /// code organization and do not constitute part of public API of the assembly.
    /// </remarks>
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Updates import log file.
        /// </summary>
        /// <param name="sequence">Specifies the sequence number of the log entry.</param>
        /// <param name="currentFileNo">Specifies the value relevant to file column in the log file.</param>
        /// <param name="currentFileDetail">Specifies the value relevant to file name column in the log file.</param>
        /// <param name="counterDate">Specifies the value relevant to counter date column in the log file.</param>
        /// <remarks></remarks>
        private void WriteRecordLine(int sequence, string currentFileNo, string currentFileDetail, DateTime counterDate)
        {
            // Any exception from formatting or writing the row is logged under the domain name and
            // swallowed, so a broken counter log never interrupts the caller.
            try
            {
                // The counter log is optional: while _counterLogWriter is null the call writes
                // nothing and reports nothing.
                if (_counterLogWriter != null)
                {
                    // Values go in the order _logID, counterDate, sequence, currentFileNo,
                    // currentFileDetail, each wrapped by StringFormat.DoubleQuotes, and this order
                    // must match the placeholders in CounterLogFormat.
                    _counterLogWriter.WriteLine(ImportMessages.CounterLogFormat(), _logID, StringFormat.DoubleQuotes
                        (counterDate), StringFormat.DoubleQuotes(sequence), StringFormat.DoubleQuotes
                        (currentFileNo), StringFormat.DoubleQuotes(currentFileDetail));

                    // Flushing after every row pushes the line to the file at once instead of
                    // leaving it in the writer's buffer.
                    _counterLogWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.CounterLogFileFail(), ex.Message);
            }
        }

        /// <summary>
        /// Updates main csv log file.
        /// </summary>
        private void WriteSummaryLine()
        {
            try
            {
                // The machine name fills the first column; the result is compared with
                // String.Empty, so only an empty string is replaced by the LocalMachine text.
                string addingToList = PelveraMachineName.GetValue();
                if (addingToList == String.Empty)
                {
                    addingToList = ImportMessages.LocalMachine();
                }

                // Log previous file details
                if (_logFileWriter != null)
                {
                    // Column order is machine, end time, name, directory, size, extension,
                    // duration, status, error description, source path and medium path; the
                    // extension has the FileExtensionReplace text removed, and the order must
                    // match the placeholders in MainLogRowFormat.
                    _logFileWriter.WriteLine
                    (ImportMessages.MainLogRowFormat(),
                        addingToList,
                        StringFormat.DoubleQuotes(_fileCreateDateTimeEnd),
                        StringFormat.DoubleQuotes(_fileName),
                        StringFormat.DoubleQuotes(_fileDirectory),
                        StringFormat.DoubleQuotes(_currentFileSize),
                        StringFormat.DoubleQuotes(_fileExtension.Replace(ImportMessages.FileExtensionReplace(), "")),
                        StringFormat.DoubleQuotes(_migrationDuration),
                        StringFormat.DoubleQuotes(_importStatus),
                        StringFormat.DoubleQuotes(_errorDescription),
                        StringFormat.DoubleQuotes(_sourceFilepath),
                        StringFormat.DoubleQuotes(_mediumFilepath)
                    );
                    _logFileWriter.Flush();
                    // The activity XML is saved only after the row has been flushed, so both
                    // record the same file.
                    SaveActivityXml();
                    // Clearing the error description stops the next summary row from carrying this
                    // file's error; it happens only when the main writer exists, because it sits
                    // inside the null check.
                    _errorDescription = string.Empty;
                }
            }
            catch (Exception ex)
            {
                // Failures here are logged under LogDomainName instead of DomainName, which keeps
                // them apart from the entry-level failures.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogDomainName(), ImportMessages.MainMigLogFileFail(), ex.Message);
            }
        }

        /// <summary>
        /// Writes an entry to the main log file and, for failed entries, to the error log file.
        /// </summary>
        /// <param name="migrationRow">Specifies the entry details.</param>
        /// <remarks></remarks>
        private void WriteEntryLine(ItemInfo migrationRow)
        {
            try
            {
                // With no main log writer nothing is written, and the failure-log copy is skipped
                // as well, because that call sits inside this block.
                if (_logFileWriter != null)
                {
                    // When inline pausing is on and Priority is positive and not 20, Tag is
                    // overwritten on the caller's ItemInfo object, so later writes of the same
                    // row, such as WriteShortEntryLine or WriteErrorEntryLine, see the Inline tag.
                    if (InlineMigrationPause == true && migrationRow.Priority > 0 && migrationRow.Priority != 20)
                    {
                        migrationRow.Tag = ImportMessages.Inline();
                    }
                    // Weight is rounded for display: 0 stays 0, a value below 1 keeps one decimal
                    // (0.46 gives 0.5, -3.44 gives -3.4), and anything else is rounded to a whole
                    // number with Math.Round's default to-even rule (12.5 gives 12, 13.5 gives
                    // 14).
                    double fileSize = migrationRow.Weight == 0 ? 0 : migrationRow.Weight < 1 ? (double)(double)System.Math.Round(Convert.ToDecimal(migrationRow.Weight), 1) : (double)(double)System.Math.Round(Convert.ToDecimal(migrationRow.Weight), 0);

                    // The row has _logID followed by eleven quoted values: Modified, Size, Name,
                    // Description, Status, rounded weight, Priority, Category, Tag, Label and
                    // Kind, with the FileExtensionReplace text removed from Status and Kind.
                    this._logFileWriter.WriteLine(ImportMessages.MoveMigrationSuccessCsvHeaders(), _logID,
                        StringFormat.DoubleQuotes(migrationRow.Modified),
                        StringFormat.DoubleQuotes(migrationRow.Size),
                        StringFormat.DoubleQuotes(migrationRow.Name),
                        StringFormat.DoubleQuotes(migrationRow.Description),
                        StringFormat.DoubleQuotes(migrationRow.Status.Replace(ImportMessages.FileExtensionReplace(), "")),
                        StringFormat.DoubleQuotes(fileSize),
                        StringFormat.DoubleQuotes(migrationRow.Priority),
                        StringFormat.DoubleQuotes(migrationRow.Category),
                        StringFormat.DoubleQuotes(migrationRow.Tag),
                        StringFormat.DoubleQuotes(migrationRow.Label),
                        StringFormat.DoubleQuotes(migrationRow.Kind.Replace(ImportMessages.FileExtensionReplace(), ""))
                        );

                    _logFileWriter.Flush();
                    // A negative Priority sends the same row to the failure log through
                    // WriteErrorEntryLine after the main row is flushed, so the main log always
                    // holds the entry first.
                    if (migrationRow.Priority < 0)
                    {
                        WriteErrorEntryLine(migrationRow);
                    }
                }
            }
            catch (Exception ex)
            {
                // Conversion errors from the weight rounding, such as an overflow in
                // Convert.ToDecimal, end up here as well and are only logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.EntryLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Writes a short entry to the short log file.
        /// </summary>
        /// <param name="migrationRow">Specifies the entry details.</param>
        /// <remarks></remarks>
        private void WriteShortEntryLine(ItemInfo migrationRow)
        {
            try
            {
                // The short log is optional in the same way as the main log: a null writer means
                // no row.
                if (_shortLogWriter != null)
                {
                    // The short row holds seven values: _logID, Modified, Name, Description,
                    // Priority, Category and Tag. It has no size, status, label or kind, and it
                    // does not apply the inline Tag rule, so it shows the Inline tag only if
                    // WriteEntryLine has already run on the same object.
                    _shortLogWriter.WriteLine(ImportMessages.ShortEntryLogFormat(), _logID,
                        StringFormat.DoubleQuotes(migrationRow.Modified),
                        StringFormat.DoubleQuotes(migrationRow.Name),
                        StringFormat.DoubleQuotes(migrationRow.Description),
                        StringFormat.DoubleQuotes(migrationRow.Priority),
                        StringFormat.DoubleQuotes(migrationRow.Category),
                        StringFormat.DoubleQuotes(migrationRow.Tag)
                        );

                    _shortLogWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                // Failures are logged with the ShortEntryLogFail message and swallowed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.ShortEntryLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Writes an entry to the error log file.
        /// </summary>
        /// <param name="migrationRow">Specifies the entry details.</param>
        /// <remarks></remarks>
        private void WriteErrorEntryLine(ItemInfo migrationRow)
        {
            try
            {
                // The weight is rounded by the same rules as in WriteEntryLine, before the writer
                // check, so a value that cannot be converted is reported even when no failure log
                // is open.
                double fileSize = migrationRow.Weight == 0 ? 0 : migrationRow.Weight < 1 ? (double)(double)System.Math.Round(Convert.ToDecimal(migrationRow.Weight), 1) : (double)(double)System.Math.Round(Convert.ToDecimal(migrationRow.Weight), 0);
                if (this._migrationFailureLogWriter != null)
                {
                    // The same format and column order as the main log are used, so a failure row
                    // lines up column for column with its row in the main log.
                    this._migrationFailureLogWriter.WriteLine(ImportMessages.MoveMigrationSuccessCsvHeaders(), _logID,
                       StringFormat.DoubleQuotes(migrationRow.Modified),
                       StringFormat.DoubleQuotes(migrationRow.Size),
                       StringFormat.DoubleQuotes(migrationRow.Name),
                       StringFormat.DoubleQuotes(migrationRow.Description),
                       StringFormat.DoubleQuotes(migrationRow.Status.Replace(ImportMessages.FileExtensionReplace(), "")),
                       StringFormat.DoubleQuotes(fileSize),
                       StringFormat.DoubleQuotes(migrationRow.Priority),
                       StringFormat.DoubleQuotes(migrationRow.Category),
                       StringFormat.DoubleQuotes(migrationRow.Tag),
                       StringFormat.DoubleQuotes(migrationRow.Label),
                       StringFormat.DoubleQuotes(migrationRow.Kind.Replace(ImportMessages.FileExtensionReplace(), ""))
                       );

                    // Flushing each failure row keeps the failure log current while the import is
                    // still running.
                    this._migrationFailureLogWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                // Failures are logged under LogDomainName with the ErrorEntryLogFail message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogDomainName(), ImportMessages.ErrorEntryLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Updates progress bar.
        /// </summary>
        /// <param name="logID">Process control id of this migration. This must be same as in Ecmigration log table (field ID).</param>
        /// <param name="updateState">The processing state of the migration.</param>
        /// <remarks></remarks>
        private void ReportState(string logID, UIUpdateState updateState)
        {

            // Only the state is reported: the percentage is 0, all five text slots are empty, and
            // the enum is passed as its numeric value through the int cast.
            ExportCanceller.UpdateProgressBarRecord(logID, 0, "", "", "", "", "", (int)updateState);
        }

        /// <summary>
        /// Updates progress bar.
        /// </summary>
        /// <param name="logID">Process control id of this migration. This must be same as in migration log table (field ID).</param>
        /// <param name="counter">targeted value of this task.</param>
        /// <param name="updateState">The processing state of the migration.</param>
        /// <remarks></remarks>
        private void ReportProgress(string logID, long counter, UIUpdateState updateState)
        {
            double progressPercent = 0;
            // Without CanImportFiles no progress record is written; the attempt is logged with the
            // TaskTypeNotDefined message and the counter value, and the method returns.
            if (!CanImportFiles)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.CannotUpdateProgressBar(), ImportMessages.TaskTypeNotDefined(), counter.ToString());
                return;
            }
            // Only Calculation, Migration and Updating produce an update; any other state returns
            // without touching the progress record.
            switch (updateState)
            {
                case UIUpdateState.Calculation:
                    try
                    {
                        // During calculation the percentage is counter divided by _totalAmount,
                        // times 100, and it stays 0 while _totalAmount is not positive; for
                        // example 30 of 120 gives 25, and the later int cast truncates 33.3 to 33.
                        if (_totalAmount > 0)
                        {
                            progressPercent = ((double)counter / (double)_totalAmount) * 100;
                        }

                        // During calculation the size text and the first text are built from the
                        // running estimate fields, not from the counter argument.
                        string fileSizeCalco = FormatByteSize(_estimatedFileSize);
                        string progressTextCalco = String.Format(ImportMessages.ProgressBarTextFormat1(), _estimatedFolderCounter.ToString(ImportMessages.CultureDefault()), fileSizeCalco, _estimatedFileCounter.ToString(ImportMessages.CultureDefault()));
                        // The second to fourth texts are built from the Estimated and
                        // MigrationVariance messages; the second uses format 1, and the third and
                        // fourth are identical strings built with format 3.
                        string progressTextTestCalco1 = String.Format(ImportMessages.ProgressBarTextFormat1(), ImportMessages.Estimated(), ImportMessages.MigrationVariance(), ImportMessages.Estimated());
                        string progressTextTestCalco2 = String.Format(ImportMessages.ProgressBarTextFormat3(), ImportMessages.Estimated(), ImportMessages.MigrationVariance(), ImportMessages.Estimated());
                        string progressTextTestCalco3 = String.Format(ImportMessages.ProgressBarTextFormat3(), ImportMessages.Estimated(), ImportMessages.MigrationVariance(), ImportMessages.Estimated());
                        // The last text repeats the estimate counts and size in format 3 instead
                        // of format 1.
                        string progressTextTestCalco4 = String.Format(ImportMessages.ProgressBarTextFormat3(), _estimatedFolderCounter.ToString(ImportMessages.CultureDefault()), fileSizeCalco, _estimatedFileCounter.ToString(ImportMessages.CultureDefault()));

                        // Every text slot is filled in this state, so the receiver gets estimate
                        // values in all positions.
                        ExportCanceller.UpdateProgressBarRecord(logID, (int)progressPercent, progressTextCalco, progressTextTestCalco1, progressTextTestCalco2, progressTextTestCalco3, progressTextTestCalco4, (int)updateState);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.CannotUpdateProgressBar(), ex.Message);
                    }
                    break;
                case UIUpdateState.Migration:
                    try
                    {
                        // Each bucket's size total is formatted separately: the estimate,
                        // link-migrated, oversized and migrated sizes.
                        string fileSize = FormatByteSize(_estimatedFileSize);
                        string fileSizeLarge = FormatByteSize(_migratedSizeFolderExceptLargeFolder);
                        string fileSizeMaxSize = FormatByteSize(_migratedFolderMaxSize);
                        string fileSizeM = FormatByteSize(_migratedFolderSize);
                        // When nothing has been estimated, the percentage is forced to 100, so an
                        // empty estimate shows as complete instead of being divided by zero. The
                        // result is not capped, so counting more items than were estimated gives a
                        // value above 100.
                        if ((_estimatedFolderCounter + _estimatedFileCounter) > 0)
                        {
                            // Every term is an integer counter field, so the sum is converted to
                            // double before the division and the multiply by 100. For example, 50
                            // processed of 200 estimated gives 50 / 200 = 0.25, then 0.25 * 100 =
                            // 25.
                            progressPercent = ((double)(_fileMigrated + _failedFileCounter + _migratedFolderExceptLargeFolder_FileCounter + _fileExceedMaxSizeCounter + _largeFileCounter + _migratedFolderExceptMaxSizeFolder_FileCounter) / (double)(_estimatedFolderCounter + _estimatedFileCounter)) * 100;
                        }
                        else
                        {
                            progressPercent = 100;
                        }
                        // The first text repeats the estimated folder count, size and file count,
                        // as in the calculation state.
                        string progressTextMigration = String.Format(ImportMessages.ProgressBarTextFormat1(), _estimatedFolderCounter.ToString(ImportMessages.CultureDefault()), fileSize, _estimatedFileCounter.ToString(ImportMessages.CultureDefault()));
                        // Texts one to three each pair two counters with one size: migrated and
                        // failed with _migratedFolderSize, link-migrated and large with
                        // _migratedSizeFolderExceptLargeFolder, and oversized with the
                        // folder-content counter and _migratedFolderMaxSize.
                        string progressTextTestMigration1 = String.Format(ImportMessages.ProgressBarTextFormat3(), _fileMigrated.ToString(ImportMessages.CultureDefault()), fileSizeM, _failedFileCounter.ToString(ImportMessages.CultureDefault()));
                        string progressTextTestMigration2 = String.Format(ImportMessages.ProgressBarTextFormat3(), _migratedFolderExceptLargeFolder_FileCounter.ToString(ImportMessages.CultureDefault()), fileSizeLarge, _largeFileCounter.ToString(ImportMessages.CultureDefault()));
                        string progressTextTestMigration3 = String.Format(ImportMessages.ProgressBarTextFormat3(), _fileExceedMaxSizeCounter.ToString(ImportMessages.CultureDefault()), fileSizeMaxSize, _migratedFolderExceptMaxSizeFolder_FileCounter.ToString(ImportMessages.CultureDefault()));

                        // The folder remainder subtracts the migrated, oversized and link-migrated
                        // counters, the file remainder subtracts the failed, folder-content and
                        // large counters, and the size remainder subtracts all three size totals;
                        // for example, an estimate of 5000 less 3000, 1000 and 500 leaves 500.
                        double migratedFolderExceptIncompFolder = _estimatedFolderCounter - (_fileMigrated + _fileExceedMaxSizeCounter + _migratedFolderExceptLargeFolder_FileCounter);
                        double migratedFileExceptIncompFile = _estimatedFileCounter - (_failedFileCounter + _migratedFolderExceptMaxSizeFolder_FileCounter + _largeFileCounter);
                        double migratedFileSizeExceptIncompFile = _estimatedFileSize - (_migratedFolderSize + _migratedFolderMaxSize + _migratedSizeFolderExceptLargeFolder);
                        // Each remainder is clamped at zero, so 10 estimated against 12 counted
                        // shows 0 instead of -2.
                        migratedFolderExceptIncompFolder = migratedFolderExceptIncompFolder < 0 ? 0 : migratedFolderExceptIncompFolder;
                        migratedFileExceptIncompFile = migratedFileExceptIncompFile < 0 ? 0 : migratedFileExceptIncompFile;
                        migratedFileSizeExceptIncompFile = migratedFileSizeExceptIncompFile < 0 ? 0 : migratedFileSizeExceptIncompFile;
                        string migratedFileSizeExceptIncompFile1 = FormatByteSize(migratedFileSizeExceptIncompFile);

                        string progressTextTestMigration4 = String.Format(ImportMessages.ProgressBarTextFormat3(), migratedFolderExceptIncompFolder.ToString(ImportMessages.CultureDefault()), migratedFileSizeExceptIncompFile1, migratedFileExceptIncompFile.ToString(ImportMessages.CultureDefault()));

                        // The third and fourth slots receive Migration3 and then Migration2, so
                        // the oversized text comes before the link text in the record.
                        ExportCanceller.UpdateProgressBarRecord(logID, (int)progressPercent, progressTextMigration, progressTextTestMigration1, progressTextTestMigration3, progressTextTestMigration2, progressTextTestMigration4, (int)updateState);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.CannotUpdateProgressBar(), ex.Message);
                    }
                    break;
                case UIUpdateState.Updating:
                    try
                    {
                        // In the updating state the percentage is _progressStepSize times counter
                        // plus the loop counter divided by _totalAmount; for example a step of 2,
                        // counter 10, loop 5 and total 50 give 20 + 0.1 = 20.1, which the int cast
                        // makes 20.
                        progressPercent = (_progressStepSize * counter) + ((double)_updateDocWithMDLoopCounter / (double)_totalAmount);
                        // The total amount, as plain text, goes into the first text slot; the
                        // counter-of-total text goes into the last slot.
                        string tolalAmount = _totalAmount.ToString();
                        // These texts use format 4 and the current culture's plain ToString,
                        // unlike the other states, which format with CultureDefault.
                        string progressTextTestUpdate1 = String.Format(ImportMessages.ProgressBarTextFormat4(), _fileMigrated.ToString(), _failedFileCounter.ToString());
                        string progressTextUpdate = String.Format(ImportMessages.ProgressBarTextFormat5(), counter.ToString(), _totalAmount.ToString());
                        string progressTextTestUpdate2 = String.Format(ImportMessages.ProgressBarTextFormat4(), _migratedFolderExceptLargeFolder_FileCounter.ToString(), _largeFileCounter.ToString());
                        string progressTextTestUpdate3 = String.Format(ImportMessages.ProgressBarTextFormat4(), _fileExceedMaxSizeCounter.ToString(), _migratedFolderExceptMaxSizeFolder_FileCounter.ToString());
                        // The slot order matches the migration state: the oversized pair is third
                        // and the link pair is fourth.
                        ExportCanceller.UpdateProgressBarRecord(logID, (int)progressPercent, tolalAmount, progressTextTestUpdate1, progressTextTestUpdate3, progressTextTestUpdate2, progressTextUpdate, (int)updateState);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.CannotUpdateProgressBar(), ex.Message);
                    }
                    break;
                default:
                    return;
            }
        }

        /// <summary>
        /// Sets file size in bytes, KB, MB or GB as per the size.
        /// </summary>
        /// <param name="size">Specifies the size of the file.</param>        
        /// <returns>Formatted File Size</returns>
        /// <remarks></remarks>
        private string FormatByteSize(double size)
        {
            // The unit comes from binary thresholds of 1024, 1024 squared and 1024 cubed, and the
            // value is rounded to one decimal before being formatted with DecimalFormat; for
            // example 500 gives 500 bytes and 1536 gives 1.5 KB.
            double _size = Convert.ToDouble(size);

            string formattedFileSize = string.Empty;
            // Zero and negative values fall into the bytes branch, because only the upper bound is
            // tested.
            if (_size < 1024)
            {
                decimal valueKB = System.Math.Round(Convert.ToDecimal(_size), 1);
                formattedFileSize = valueKB.ToString(ImportMessages.DecimalFormat()) + ImportMessages.FileSizeInBytes();
            }
            else if (_size < 1048576)
            {
                // Rounding happens after the division, so 1048575 gives 1023.999, which rounds to
                // 1024.0 KB instead of switching to MB.
                decimal valueKB = System.Math.Round(Convert.ToDecimal(_size / 1024), 1);
                formattedFileSize = valueKB.ToString(ImportMessages.DecimalFormat()) + ImportMessages.FileSizeInKB();
            }
            else if (_size < 1073741824)
            {
                decimal valueMB = System.Math.Round(Convert.ToDecimal(_size / 1048576), 1);
                formattedFileSize = valueMB.ToString(ImportMessages.DecimalFormat()) + ImportMessages.FileSizeInMB();
            }
            else
            {
                // Anything from 1024 cubed upward is shown in GB, with no larger unit, so 5 TB
                // shows as 5120.0 GB.
                formattedFileSize = System.Math.Round(Convert.ToDecimal(_size / 1073741824), 1).ToString(ImportMessages.DecimalFormat()) + ImportMessages.FileSizeInGB();
            }

            return formattedFileSize;
        }

        /// <summary>
        /// Adds the fill-in values of the mapped fields to the field definitions of the SharePoint list.
        /// </summary>
        /// <param name="rowInfo">Specifies the mapping details.</param>
        /// <param name="netCred">Specifies the credentials for the list service.</param>
        /// <remarks></remarks>
        private void UpdateListFillInFields(MappingSet rowInfo, ICredentials netCred)
        {
            // The proxy, document, node and row are declared outside the try so that the finally
            // block can release them whatever path is taken.
            Pelvera.Dockit.Importing.ListManagement.Lists _listService = null;
            XmlDocument _xmlDocument = null;
            XmlNode _folderNode = null;
            MappingSet _row = null;
            try
            {
                _row = rowInfo;
                // Nothing is sent when the mapping is null or has no metadata keys, but the
                // finally block still disposes the row, so the caller must not use rowInfo after
                // this call.
                if (rowInfo != null && rowInfo.MetaDataColl.Keys.Count > 0)
                {
                    // The proxy address is the site URL from the global setting plus the
                    // ListServiceUrl suffix, and the request manager then configures the proxy for
                    // that site before any call is made.
                    _listService = new Pelvera.Dockit.Importing.ListManagement.Lists();
                    _listService.Url = _row.CurrentGlobalSetting.GetServiceUrl().GetSiteUrl() + ImportMessages.ListServiceUrl();
                    _listService.Credentials = netCred;
                    _row.CurrentGlobalSetting.GetServiceUrl().RequestManager.ConfigureRequest(_listService, _row.CurrentGlobalSetting.GetServiceUrl().GetSiteUrl());
                    _xmlDocument = new XmlDocument();
                    // The container element is named by the UpdateType message with an empty
                    // namespace, and its InnerXml is filled only after every field has been
                    // processed.
                    _folderNode = _xmlDocument.CreateNode(XmlNodeType.Element, ImportMessages.UpdateType(), "");
                    StringBuilder sbStudDoc = new StringBuilder();
                    // Field numbering starts at 1 and goes up only for fields that are actually
                    // appended, so skipped fields leave no gaps in the numbers.
                    int retrunKeyCol = 1;
                    foreach (CacheKey itemFiled in _row.MetaDataColl.Keys)
                    {
                        // Fields are considered either when the setting always adds new values, or
                        // when it follows the SharePoint default and the field allows multiple
                        // values; any other setting skips every field.
                        if (_importSettings.FileOperations.FillInField == Pelvera.Dockit.Importing.Model.FillInFieldAppendType.AlwaysAddNewValues
                            || ((_importSettings.FileOperations.FillInField == Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault)
                            && (itemFiled.IsAllowMultipleValuesExists())))
                        {
                            StringCollection existingFieldValues = _row.MetaDataColl[itemFiled];
                            // A field is written only when the number of collected values differs
                            // from the number of MethodInnerText elements in its mapping data;
                            // equal counts mean nothing new to add, and Equals on the two boxed
                            // ints compares their values.
                            if (!Equals(existingFieldValues.Count, itemFiled.MappingData().GetElementsByTagName(ImportMessages.MethodInnerText()).Count))
                            {
                                // The markup for one field is the numbered element, the mapping
                                // element's attributes as name and quoted value pairs, the
                                // HTML-encoded values, the optional encoded child text, and then
                                // the closing parts.
                                sbStudDoc.Append(ImportMessages.MethodElement() + retrunKeyCol++ + ImportMessages.MethodCol());
                                XmlElement xmlElement = itemFiled.MappingData();
                                sbStudDoc.Append(ImportMessages.MethodGet());
                                foreach (XmlAttribute xmlAttribute in xmlElement.Attributes)
                                {
                                    // Attribute values are quoted by StringFormat.Quotes but not
                                    // HTML-encoded, unlike the field values below.
                                    sbStudDoc.Append(xmlAttribute.Name + ImportMessages.MethodPlus() + StringFormat.Quotes(xmlAttribute.Value) + ImportMessages.MethodTi());
                                }

                                sbStudDoc.Append(ImportMessages.MethodR());
                                sbStudDoc.Append(ImportMessages.MethodValue());
                                foreach (string returnKeyValue in existingFieldValues)
                                {
                                    // HtmlEncode turns characters such as < and & in values into
                                    // entities, so the text can later be assigned to InnerXml
                                    // without being read as markup.
                                    sbStudDoc.Append(ImportMessages.MethodParagraph() + HttpUtility.HtmlEncode(returnKeyValue) + ImportMessages.MethodCommit());
                                }

                                sbStudDoc.Append(ImportMessages.MethodParam());
                                // The indexer returns the first child element with that name, or
                                // null when there is none, in which case that part is left out.
                                XmlNode activeStudDoc = xmlElement[ImportMessages.MethodLength()];
                                if (activeStudDoc != null)
                                {
                                    sbStudDoc.Append(ImportMessages.MethodPublic() + HttpUtility.HtmlEncode(activeStudDoc.InnerText) + ImportMessages.MethodProb());
                                }

                                sbStudDoc.Append(ImportMessages.MethodThrow());
                                sbStudDoc.Append(ImportMessages.MethodTry());
                            }
                        }
                    }
                    // UpdateList is called only when at least one field was appended, so a mapping
                    // with no changed fields causes no web-service call.
                    if (sbStudDoc.Length > 0)
                    {
                        _folderNode.InnerXml = sbStudDoc.ToString();
                        // Only the list id and the new-fields node are passed; the other update
                        // arguments are null.
                        _listService.UpdateList(_row.CurrentGlobalSetting.GetListId().ToString(), null, null, _folderNode, null, null);
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                // A SOAP fault from the list service is logged with the same message as any other
                // failure and is not rethrown.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.UpdateFieldFailLog(), soapEx.Message);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.UpdateFieldFailLog(), ex.Message);
            }
            finally
            {
                // The proxy is disposed whether the update succeeded, failed or was never
                // attempted.
                if (_listService != null)
                {
                    _listService.Dispose();
                    _listService = null;
                }
                if (_row != null)
                {
                    // The mapping row is disposed on every path, including when it had no
                    // metadata; this is why the method owns the row passed in.
                    _row.Dispose();
                }
                _xmlDocument = null;
                _folderNode = null;
            }
        }

        /// <summary>
        /// Resolves the user name written to the log files.
        /// </summary>
        private void ResolveCurrentUser()
        {
            try
            {
                // _logID is the first column of every row written above, so rows written before
                // this runs carry whatever value _logID held before.
                if (PelveraMachineName != null)
                {
                    _logID = PelveraMachineName.GetValue();
                }
                // Both a null and an empty machine name fall back to the LocalMachine text.
                if (string.IsNullOrEmpty(_logID))
                {
                    _logID = ImportMessages.LocalMachine();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.ResolveUserFail(), ex.Message);
            }
        }

        /// <summary>
        /// Collects data to Log about the successful migration of a file or folder path.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileFullPath">Specifies the full path of the file or folder.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="sourcePath">Specifies the source path.</param>
        /// <remarks></remarks>
        private void ProcessPathItem(int fileSize, string fileFullPath, string fileName, string sourcePath)
        {
            string filename = fileName;
            string fileDirectory = fileFullPath;
            int migratedFileSize = fileSize;
            try
            {
                // For the backup package method the item is counted as one oversized entry with
                // zero length, without touching the file system.
                if (Method == ImportMessages.WebsiteBackupPackage())
                {
                    _fileExceedMaxSizeCounter++;
                    _logEntry.LogActivity(migratedFileSize, ImportMessages.Migrated(), 1, true, 0);
                    _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesOver(), 0, 0);
                }
                else
                {
                    // An existing file adds one to the oversized count, and its length, converted
                    // by BytesToKilobytes, to _migratedFolderMaxSize; the same converted length is
                    // passed to LogActivity.
                    if (File.Exists(fileDirectory))
                    {
                        _fileExceedMaxSizeCounter++;
                        _migratedFolderMaxSize += BytesToKilobytes(new FileInfo(fileDirectory).Length);
                        _logEntry.LogActivity(migratedFileSize, ImportMessages.Migrated(), 1, true, BytesToKilobytes(new FileInfo(fileDirectory).Length));
                        _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesOver(), 0, 0);
                    }
                    else if (Directory.Exists(fileDirectory))
                    {
                        Metrics _contentCountObj = null;
                        _migratedFolderExceptMaxSizeFolder_FileCounter++;
                        _migrationLogger.LogTree(fileName, ImportMessages.IncompleteFiles(), 0, 0);
                        if (Method != ImportMessages.WebsiteBackupPackage())
                        {
                            // Only the path argument is used for enumeration here; the empty
                            // strings fill the link-related parameters.
                            _contentCountObj = CountFolderContents(filename, fileDirectory, -1, "", "", "");
                            // One tree entry is written per subfolder and one per file, so the
                            // tree shows each counted item; for example 3 subfolders and 10 files
                            // give 3 IncompleteFiles entries and 10 IncompleteFilesOver entries.
                            for (int _counterFolder = 0; _counterFolder < _contentCountObj.Width; _counterFolder++)
                            {
                                _migrationLogger.LogTree(filename, ImportMessages.IncompleteFiles(), 0, 0);
                            }
                            for (int _counterFile = 0; _counterFile < _contentCountObj.Height; _counterFile++)
                            {
                                _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesOver(), 0, 0);
                            }
                            // Subfolders are added to the folder-content counter, files to the
                            // oversized counter, and the total size in KB to
                            // _migratedFolderMaxSize.
                            _migratedFolderMaxSize += _contentCountObj.Depth;
                            _migratedFolderExceptMaxSizeFolder_FileCounter += (int)_contentCountObj.Width;
                            _fileExceedMaxSizeCounter += (int)_contentCountObj.Height;

                            // The folder count passed to LogActivity is 1 plus the subfolders, so
                            // the folder itself is included; with 3 subfolders it is 4.
                            _logEntry.LogActivity(migratedFileSize, ImportMessages.Migrated(), _contentCountObj.Height, ImportMessages.Imported(), 1 + _contentCountObj.Width, _contentCountObj.Depth);
                        }
                    }
                }
                // The path counter goes up for every call that does not throw, including a path
                // that is neither a file nor a directory and so adds no other count.
                _migratedFolderCounter++;
            }
            catch (Exception ex)
            {
                // An exception part way through leaves any counters already incremented in place
                // and skips the path counter.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.SuccessLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity while a file is successfuly migrated.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="fileLength">Specifies the length of the file in KB.</param>
        /// <remarks></remarks>
        private void CountFileItem(int fileSize, string fileName, double fileLength)
        {
            string filename = fileName;
            double migratedLength = fileLength;
            int migratedFileSize = fileSize;
            try
            {
                // A single file is counted in the same oversized bucket that ProcessPathItem uses
                // for files, with its length taken as KB.
                _fileExceedMaxSizeCounter++;
                _migratedFolderMaxSize += migratedLength;
                _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesOver(), 0, 0);
                _logEntry.LogActivity(migratedFileSize, ImportMessages.Migrated(), 1, true, fileLength);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.FileLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity while a content is migrated as a link.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="fileLength">Specifies the length of the file in KB.</param>
        /// <remarks></remarks>
        private void CountFolderItem(int fileSize, string fileName, double fileLength)
        {
            string filename = fileName;
            double migratedLength = fileLength;
            int migratedFileSize = fileSize;
            try
            {
                // The link-migrated bucket gets one count and the given length, which
                // ReportProgress shows in its link text and subtracts in its remainders.
                _migratedFolderExceptLargeFolder_FileCounter++;
                _migratedSizeFolderExceptLargeFolder += migratedLength;
                _migrationLogger.LogTree(filename, ImportMessages.IncompleteLarge(), 0, 0);
                _logEntry.LogActivity(migratedFileSize, ImportMessages.LinkMigrated(), 1, true, fileLength);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.FolderLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity while a content is successfuly migrated.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="fileLength">Specifies the length of the file in KB.</param>
        /// <remarks></remarks>
        private void CountMigratedItem(int fileSize, string fileName, double fileLength)
        {
            string filename = fileName;
            double migratedLength = fileLength;
            int migratedFileSize = fileSize;
            try
            {
                // A migrated file adds to _fileMigrated and _migratedFolderSize, which feed the
                // first pair in ReportProgress.
                _fileMigrated++;
                _migratedFolderSize += migratedLength;
                _migrationLogger.LogTree(filename, ImportMessages.MigratedFiles(), 0, 0);
                // The second tree entry carries the length, so the tree keeps both a count entry
                // and a size entry for each migrated file.
                _migrationLogger.LogTree(filename, ImportMessages.MigratedSize(), migratedLength, 0);
                // Activity is recorded under the LinkMigrated status with a count of 1 and the
                // given length.
                _logEntry.LogActivity(migratedFileSize, ImportMessages.LinkMigrated(), 1, true, fileLength);
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.MigratedLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity for a folder linked to a local path.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="callName">Specifies the call name of the link item.</param>
        /// <param name="url">Specifies the URL.</param>
        /// <param name="migratedAs">Specifies the type of link item.</param>
        /// <remarks></remarks>
        private void ProcessFolderItem(int fileSize, string fileName, string callName, string url, string migratedAs)
        {
            string filename = fileName;
            string localPath = string.Empty;
            string _callName = callName;
            string _url = url;
            int migratedFileSize = fileSize;
            Metrics _contentCountObj = null;
            string migrateAs = migratedAs;
            string linkType = ImportMessages.Local();
            string assignedClassType = ImportMessages.AssignedClass();
            try
            {
                // Without a URL the item gets only an InvalidLink tree entry, and no counter or
                // activity changes.
                if (!string.IsNullOrEmpty(_url))
                {
                    // The link itself is counted once in the folder-content bucket before its
                    // contents are counted.
                    _migratedFolderExceptMaxSizeFolder_FileCounter++;
                    _migrationLogger.LogTree(filename, ImportMessages.IncompleteFiles(), 0, 0);

                    if (Method != ImportMessages.WebsiteBackupPackage())
                    {
                        // localPath becomes the file name when callName is empty and the URL
                        // otherwise; it is passed as the item name, while _callName is passed as
                        // the folder to enumerate.
                        if (string.IsNullOrEmpty(_callName))
                        {
                            localPath = filename;
                        }
                        else
                        {
                            localPath = _url;
                        }

                        // With an empty callName the enumeration of an empty path throws inside
                        // CountFolderContents, which logs it and returns zero for every count.
                        _contentCountObj = CountFolderContents(localPath, _callName, -1, migrateAs, linkType, assignedClassType);

                        // Subfolders and files get one tree entry each, using the same statuses as
                        // a local directory in ProcessPathItem.
                        for (int _counterFolder = 0; _counterFolder < _contentCountObj.Width; _counterFolder++)
                        {
                            _migrationLogger.LogTree(filename, ImportMessages.IncompleteFiles(), 0, 0);
                        }
                        for (int _counterFile = 0; _counterFile < _contentCountObj.Height; _counterFile++)
                        {
                            _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesOver(), 0, 0);
                        }
                        // The counts are added to the same buckets as in the directory branch of
                        // ProcessPathItem: size to _migratedFolderMaxSize, subfolders to the
                        // folder-content counter and files to the oversized counter.
                        _migratedFolderMaxSize += _contentCountObj.Depth;
                        _migratedFolderExceptMaxSizeFolder_FileCounter += (int)_contentCountObj.Width;
                        _fileExceedMaxSizeCounter += (int)_contentCountObj.Height;

                        // The folder count again includes the linked folder itself as 1 plus the
                        // subfolders.
                        _logEntry.LogActivity(migratedFileSize, ImportMessages.Migrated(), _contentCountObj.Height, ImportMessages.Imported(), 1 + _contentCountObj.Width, _contentCountObj.Depth);
                    }
                }
                else
                {
                    _migrationLogger.LogTree(filename, ImportMessages.InvalidLink(), 0, 0);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.FailToMigrateLocalLog(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity for a file linked to a URL.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="callName">Specifies the call name of the link item.</param>
        /// <param name="url">Specifies the URL.</param>
        /// <param name="migratedAs">Specifies the type of link item.</param>
        /// <remarks></remarks>
        private void ProcessFileItem(int fileSize, string fileName, string callName, string url, string migratedAs)
        {
            string filename = fileName;
            string localPath = string.Empty;
            string _callName = callName;
            string _url = url;
            int migratedFileSize = fileSize;
            Metrics _contentCountObj = null;
            string migrateAs = migratedAs;
            string linkType = ImportMessages.Url();
            try
            {
                // The link is counted in _largeFileCounter before callName is checked, so it is
                // counted even when nothing else is recorded.
                _largeFileCounter++;
                _migrationLogger.LogTree(filename, ImportMessages.IncompleteLargeOver(), 0, 0);
                // With an empty callName only a NotMigrated activity with zero length is recorded;
                // the content counts are skipped.
                if (!string.IsNullOrEmpty(_callName))
                {
                    if (Method != ImportMessages.WebsiteBackupPackage())
                    {
                        if (string.IsNullOrEmpty(_callName))
                        {
                            localPath = filename;
                        }
                        else
                        {
                            localPath = _url;
                        }

                        // The enumerated folder is _callName, and the URL link type fills both the
                        // link-type and assigned-class arguments.
                        _contentCountObj = CountFolderContents(localPath, _callName, 20, migrateAs, linkType, linkType);
                        // Files get IncompleteLarge entries and folders get IncompleteLargeOver
                        // entries, the reverse of the link's own entry above.
                        for (int _counterFile = 0; _counterFile < _contentCountObj.Height; _counterFile++)
                        {
                            _migrationLogger.LogTree(filename, ImportMessages.IncompleteLarge(), 0, 0);
                        }
                        for (int _counterFolder = 0; _counterFolder < _contentCountObj.Width; _counterFolder++)
                        {
                            _migrationLogger.LogTree(filename, ImportMessages.IncompleteLargeOver(), 0, 0);
                        }
                        // Files and the size total go to the link-migrated bucket, while
                        // subfolders go to _largeFileCounter.
                        _migratedSizeFolderExceptLargeFolder += _contentCountObj.Depth;
                        _migratedFolderExceptLargeFolder_FileCounter += (int)_contentCountObj.Height;
                        _largeFileCounter += (int)_contentCountObj.Width;

                        // Activity is recorded as LinkMigrated, with a folder count of 1 plus the
                        // subfolders, under the NotMigrated second status.
                        _logEntry.LogActivity(migratedFileSize, ImportMessages.LinkMigrated(), _contentCountObj.Height, ImportMessages.NotMigrated(), 1 + _contentCountObj.Width, _contentCountObj.Depth);
                    }
                }
                else
                {
                    _logEntry.LogActivity(migratedFileSize, ImportMessages.NotMigrated(), 1, false, 0);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.FailToMigrateURLLog(), ex.Message);
            }
        }

        /// <summary>
        /// Creates log activity when a file could not be imported.
        /// </summary>
        /// <param name="fileSize">Specifies the file size.</param>
        /// <param name="fileName">Specifies the name of the file.</param>
        /// <param name="invalidCharacters">Specifies whether the file name contains invalid characters.</param>
        /// <remarks></remarks>
        private void CountFailedItem(int fileSize, string fileName, bool invalidCharacters = false)
        {
            int migratedFileSize = fileSize;
            string filename = fileName;
            bool hasInvalidCharacters = invalidCharacters;
            try
            {
                // A name with invalid characters only gets a tree entry; it adds nothing to
                // _failedFileCounter or the activity log, so it does not raise the progress
                // percentage.
                if (hasInvalidCharacters)
                {
                    _migrationLogger.LogTree(filename, ImportMessages.IncompleteFilesInvalidCharactors(), 0, 0);
                }
                else
                {
                    // Other failures add to _failedFileCounter, which ReportProgress counts as
                    // processed and shows beside the migrated count.
                    _failedFileCounter++;
                    _migrationLogger.LogTree(filename, ImportMessages.FailedFiles(), 0, 0);
                    _logEntry.LogActivity(migratedFileSize, ImportMessages.NotMigrated(), 1, false, 0);
                }
            }
            catch (Exception ex)
            {
                // Failures are logged with FailedItemLogFail and swallowed.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.FailedItemLogFail(), ex.Message);
            }
        }

        /// <summary>
        /// Counts the files and folders.
        /// </summary>
        /// <param name="itemName">Specifies the name of the item.</param>
        /// <param name="folderPath">Specifies the path of the folder.</param>
        /// <param name="maxDepth">Specifies the maximum depth.</param>
        /// <param name="callTo">Specifies the name of the callTo folder.</param>
        /// <param name="linkType">Specifies the link type.</param>
        /// <param name="assignedClass">Specifies the assigned class.</param>
        /// <returns>Returns the Counts</returns>
        /// <remarks></remarks>
        private Metrics CountFolderContents(string itemName, string folderPath, int maxDepth, string callTo, string linkType, string assignedClass)
        {
            string fPath = folderPath;
            double folderCounter = 0;
            double fileCounter = 0;
            double filesizeTotal = 0;

            string[] files;
            string[] folders;

            Metrics returnObj = null;
            try
            {
                // The traversal mode picks what is counted: all modes except FoldersOnly sum file
                // sizes, FoldersOnly counts only folders and leaves the size at 0, and any other
                // mode returns all zeros.
                if (_folderTraversalMode == FolderTraversalOption.AllFilesAndFolders)
                {
                    // Counts use FileFilterString, while the size uses AllFilesPattern, so the
                    // size can cover files that the count filter excludes when the two patterns
                    // differ.
                    files = Directory.GetFiles(fPath, ImportMessages.FileFilterString(), SearchOption.AllDirectories);
                    folders = Directory.GetDirectories(fPath, ImportMessages.FileFilterString(), SearchOption.AllDirectories);
                    // File lengths are summed in bytes and converted by BytesToKilobytes, so Depth
                    // is in KB.
                    filesizeTotal += BytesToKilobytes(new DirectoryInfo(fPath).EnumerateFiles(ImportMessages.AllFilesPattern(), System.IO.SearchOption.AllDirectories).Sum(file => file.Length));
                    // These loops count the returned array entries one at a time, which gives the
                    // array length.
                    foreach (string file in files)
                    {
                        fileCounter++;
                    }
                    foreach (string folder in folders)
                    {
                        folderCounter++;
                    }
                }
                else if (_folderTraversalMode == FolderTraversalOption.FilesOnly)
                {
                    // Files are counted recursively here, but folders are not counted, so Width
                    // stays 0.
                    files = Directory.GetFiles(fPath, ImportMessages.FileFilterString(), SearchOption.AllDirectories);
                    filesizeTotal += BytesToKilobytes(new DirectoryInfo(fPath).EnumerateFiles(ImportMessages.AllFilesPattern(), System.IO.SearchOption.AllDirectories).Sum(file => file.Length));
                    foreach (string file in files)
                    {
                        fileCounter++;
                    }
                }
                else if (_folderTraversalMode == FolderTraversalOption.FoldersOnly)
                {
                    folders = Directory.GetDirectories(fPath, ImportMessages.FileFilterString(), SearchOption.AllDirectories);

                    foreach (string folder in folders)
                    {
                        folderCounter++;
                    }

                }
                else if (_folderTraversalMode == FolderTraversalOption.TopLevelFilesOnly)
                {
                    // Only files directly under the folder are counted and sized; subfolders add
                    // nothing.
                    files = Directory.GetFiles(fPath, ImportMessages.FileFilterString(), SearchOption.TopDirectoryOnly);
                    filesizeTotal += BytesToKilobytes(new DirectoryInfo(fPath).EnumerateFiles(ImportMessages.AllFilesPattern(), System.IO.SearchOption.TopDirectoryOnly).Sum(file => file.Length));
                    foreach (string file in files)
                    {
                        fileCounter++;
                    }
                }
            }
            catch (Exception ex)
            {
                // Counters are only incremented after every enumeration call in a branch has
                // succeeded, so a missing path, an access error or an empty path returns 0 for
                // every field.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.DomainName(), ImportMessages.ContentCountFailLog(), ex.Message);
            }

            // A Metrics object is always returned, with Height holding the file count, Width the
            // folder count and Depth the size in KB.
            returnObj = new Metrics();

            returnObj.Height = fileCounter;
            returnObj.Width = folderCounter;
            returnObj.Depth = filesizeTotal;
            return returnObj;
        }

        /// <summary>
        /// Generates complete Url.
        /// </summary>
        /// <param name="completeURl1"> First part of complete URL for the file.</param>
        /// <param name="fileNameOrurl2">Specifies the name or URL of the file.</param>
        /// <param name="completeURl2">Second part of the complete URL for the file.</param>
        /// <returns>Complete URL</returns>
        /// <remarks></remarks>
        private string BuildServerRelativeUrl(string completeURl1, string fileNameOrurl2, string completeURl2)
        {

            string completeURl = string.Empty;
            string tempString = fileNameOrurl2;
            string returnString = completeURl2;
            string completeString = completeURl1;
            // Every occurrence of fileNameOrurl2 is removed, not just the last one; a null or
            // empty value makes Replace throw, and with no try block here that exception reaches
            // the caller.
            returnString = returnString.Replace(tempString, "");

            // TrimStart removes every leading slash, not just one, once the string starts with the
            // delimiter.
            if (returnString.StartsWith(ImportMessages.SlashDelimiter()))
            {
                returnString = returnString.TrimStart('/');
            }
            // After trimming, the WSUrlPattern text is replaced by the WorkingDirectory text.
            returnString = returnString.Replace(ImportMessages.WSUrlPattern(), ImportMessages.WorkingDirectory());

            // The parts are joined with no separator, so completeURl1 must already end where the
            // remainder should begin.
            completeURl = completeString + returnString;

            return completeURl;
        }

        /// <summary>
        /// Calculates elapsed time of the migration process.
        /// </summary>
        /// <param name="taskStarted">Process start time.</param>
        /// <param name="taskCompleted">Process stop time.</param>
        /// <returns>Elapsed time.</returns>
        /// <remarks></remarks>
        private string FormatElapsedTime(DateTime taskStarted, DateTime taskCompleted)
        {
            string msg = string.Empty;
            try
            {
                // A completion time earlier than the start gives a negative span, which falls
                // through to the seconds branch with a negative value.
                TimeSpan totalTimeTaken = taskCompleted - taskStarted;

                // The strict comparisons mean an exactly 24-hour span goes to the hours branch and
                // shows 0 hours, because Hours is only the part left over after whole days.
                if (totalTimeTaken.TotalDays > 1)
                {
                    msg = ImportMessages.TotalTimeTaken() + totalTimeTaken.Days + ImportMessages.DaysLabel() + totalTimeTaken.Hours + ImportMessages.HoursLabel() + totalTimeTaken.Minutes + ImportMessages.MinutesLabel() + totalTimeTaken.Seconds + ImportMessages.SecondsLabel();
                }
                else if (totalTimeTaken.TotalHours > 1)
                {
                    msg = ImportMessages.TotalTimeTaken() + totalTimeTaken.Hours + ImportMessages.HoursLabel() + totalTimeTaken.Minutes + ImportMessages.MinutesLabel() + totalTimeTaken.Seconds + ImportMessages.SecondsLabel();
                }
                else if (totalTimeTaken.TotalMinutes > 1)
                {
                    // For example 90 seconds gives TotalMinutes 1.5, so 1 minute and 30 seconds
                    // are shown; exactly 60 seconds goes to the seconds branch and shows 0
                    // seconds.
                    msg = ImportMessages.TotalTimeTaken() + totalTimeTaken.Minutes + ImportMessages.MinutesLabel() + totalTimeTaken.Seconds + ImportMessages.SecondsLabel();
                }
                else
                {
                    msg = ImportMessages.TotalTimeTaken() + totalTimeTaken.Seconds + ImportMessages.SecondsLabel();
                }
            }
            catch
            {
            }

            // Any exception leaves msg empty, so the caller gets an empty string instead of an
            // error.
            return msg;
        }

        /// <summary>
        /// Gets the global audiences keyed by their lower case name.
        /// </summary>
        public Dictionary<string, Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience> AudienceLookup
        {
            // Returns the dictionary that LoadAudiences builds, keyed by lower-case invariant
            // audience name, so lookups must lower-case the name in the same way.
            get { return _spGlobalAudienceList; }
        }

        /// <summary>
        /// Gets or sets value indicating whether to import user based on SharePoint global group.
        /// </summary>
        public bool UseAudienceLookup
        {
            // The flag is only stored and returned here; nothing in this part reads it.
            get { return _isSPGAGlobalGroupUsed; }
            set { _isSPGAGlobalGroupUsed = value; }
        }

        /// <summary>
        /// Retrieves all global audience.
        /// </summary>
        internal void LoadAudiences()
        {
            // Audiences are loaded only when options exist and invalid lookup values are to be
            // ignored; otherwise the existing dictionary is left untouched.
            if (_migrationOptions != null && _migrationOptions.IgnoreInvalidValuesForLokupColumns)
            {
                // A new dictionary replaces the previous one before fetching, so a failed fetch
                // leaves an empty or partly filled dictionary.
                _spGlobalAudienceList = new Dictionary<string, Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience>();
                SPGlobalAudience[] spGloabAudiences;
                string fileDirectory;
                try
                {
                    spGloabAudiences = null;

                    spGloabAudiences = _migrationOptions.fetchSPGlobalAudiences();

                    if (spGloabAudiences != null)
                    {
                        foreach (SPGlobalAudience spGlobalAudience in spGloabAudiences)
                        {
                            // Add throws on a duplicate name after lower-casing, for example two
                            // audiences differing only in case; the exception is caught below and
                            // the entries already added stay.
                            _spGlobalAudienceList.Add(spGlobalAudience.AudienceName.ToLowerInvariant(), spGlobalAudience);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The logged message includes the site URL of the external reference service;
                    // an exception raised while building this message is not caught here.
                    fileDirectory = ImportMessages.GlobalGroupFails() + _externalReferenceService.GetServiceUrl().GetSiteUrl() + ImportMessages.SiteNointernalUse();
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ApplicationDomainName(), ImportMessages.GlobalAudienceLog(), fileDirectory, ex.Message);
                }
            }
        }
    }
}
