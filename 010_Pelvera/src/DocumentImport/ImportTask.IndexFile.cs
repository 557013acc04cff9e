/*
 * Decides whether one local file should go on to be imported as a remote site item, and writes an
 * ActivityRecord whenever it should not. IndexFile first may load the file's metadata into a
 * one-row mainTable and test that row against a change filter chosen by ImportSettings.dkx. It
 * then runs a chain of gates: blocked extension, per-file size limit, quota, an existing item,
 * file name validity and URL length, each of which writes a record and returns false. If
 * ImportSettings.dkv.dig is set, it lastly checks a metadata rule against a freshly built row. The
 * method reads shared state (mainTable, Reporter, duplicateBytes, _x64updater, TaskType) and
 * returns true only when every stage lets the file through.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using App.IO;
using App.Models;
using Pelvera.Windows.Application.Logging;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        private bool IndexFile(RemoteSiteModel.FileItem fileItem, string filePath, string folderPath, int entryId)
        {
            // result starts false. It becomes true only in the metadata-rule stage, or when that
            // stage is off. Every skip path returns false directly.
            var result = false;
            var path = filePath;
            var folder = folderPath;
            var id = entryId;
            double sizeKb = 0d;
            // proceed stays true unless the change-filter stage below finds that the file's row
            // does not match.
            var proceed = true;
            var record = null as ActivityRecord;
            var row = null as DataRow;
            var item = null as RemoteSiteModel.FileItem;
            try
            {
                item = fileItem;
                record = new ActivityRecord();
                record.SourcePath = filePath;
                // The record carries both ends of the transfer. WriteMainEntry writes it only on
                // skip or rule-failure paths; when the method returns true, no record is written
                // here.
                record.DestinationPath = item.GetFullUrl();
                record.EntryIndex = id;
                // The change-filter stage runs only when TaskType differs from both bfo and bfw
                // and dkx.IncludeAdded is set. Otherwise matchingRows is never examined and
                // proceed stays true.
                if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw() && ImportSettings.dkx.IncludeAdded))
                {
                    DataRow[] matchingRows = null;
                    string filter = string.Empty;
                    row = mainTable.NewRow();
                    // A new row from mainTable's schema is seeded by copying the row FindRecordRow
                    // returns for this path, folder and entry. The file-system fields below are
                    // then written over it.
                    row = CopyRowToTable(FindRecordRow(path, folder, id, false), row, false);
                    if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                    {
                        FileInfo fileInfo = null;
                        try
                        {
                            bool pathTooLong = false;
                            try
                            {
                                // The FileInfo constructor can throw PathTooLongException. That
                                // case is flagged, and the file details are then read through
                                // FileHelper instead of from fileInfo.
                                fileInfo = new System.IO.FileInfo(path);
                            }
                            catch (System.IO.PathTooLongException)
                            {
                                pathTooLong = true;
                            }

                            // Both metadata fillers run before the path-length branch, so they
                            // apply whether or not FileInfo could be built.
                            row = FillFileMetadata(filePath, row);
                            row = FillExtendedMetadata(filePath, row);
                            if (pathTooLong)
                            {
                                try
                                {
                                    FileHelper.GetFileNameOnly(path, false);
                                    string folderName = FileHelper.GetFolderName(path);
                                    DirectoryProperties details = FileHelper.GetFileDetails(path);
                                    // Sizes are turned into kilobytes by integer division, so 1536
                                    // bytes becomes 1 and anything under 1024 bytes becomes 0.
                                    row = FillDataRow(details.ph2Z7, details.dic, details.dib, folderName, details.did / 1024L, details.die, false, row);
                                }
                                catch (System.Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bxu(), ex.Message,
                                        ex.StackTrace);
                                    result = false;
                                }
                            }
                            else
                            {
                                row = FillDataRow(fileInfo.CreationTime, fileInfo.LastWriteTime, fileInfo.LastAccessTime, fileInfo.Extension,
                                    fileInfo.Length / 1024L, fileInfo.Name, false, row);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // Any failure while reading file metadata is logged and the method
                            // carries on with whatever row holds. It is not treated as a skip at
                            // this point.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), ex.Message,
                                ex.StackTrace);
                            result = false;
                        }
                    }

                    // Clearing the table first means it holds at most this file's row. Each Select
                    // below can therefore return only zero or one row.
                    mainTable.Rows.Clear();
                    if (row != null)
                    {
                        mainTable.Rows.Add(row);
                        // AcceptChanges marks the added row as unchanged, so the Select calls
                        // below see it as a current row.
                        mainTable.AcceptChanges();
                    }

                    if (ImportSettings.dkx.IncludeDeleted)
                    {
                        DateTime changedSince;
                        if (item.ObjectExists())
                        {
                            // The remote modification time is turned into text and parsed back
                            // with the invariant culture, assumed to be UTC. If parsing fails, the
                            // current UTC time is used instead and the URL is logged.
                            if (!DateTime.TryParse(item.GetTimeModified().ToString(),
                                (System.IFormatProvider) System.Globalization.CultureInfo.InvariantCulture,
                                (DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal), out changedSince))
                            {
                                changedSince = System.DateTime.UtcNow;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwr(), Resources.Messages.bws(),
                                    item.GetFullUrl());
                            }

                            // The moment used for the filter is one second after the remote time.
                            // For example, 10:00:00 becomes 10:00:01. When the remote item does
                            // not exist, DateTime.MinValue is used instead.
                            changedSince = changedSince.AddSeconds(1);
                        }
                        else
                        {
                            changedSince = DateTime.MinValue;
                        }

                        // The filter is built by placing changedSince, formatted with the blf
                        // pattern, between the bwt and bwu fragments.
                        filter = Resources.Messages.bwt() + changedSince.ToString(Resources.Messages.blf()) + Resources.Messages.bwu();
                        matchingRows = mainTable.Select(filter);
                    }
                    else if (ImportSettings.dkx.IncludeModified)
                    {
                        item.ResetStatus();
                        string modifiedText;
                        if (item.ObjectExists())
                        {
                            // Rows.Find with an object array looks up a multi-column primary key.
                            // Reporter's table must therefore be keyed on the item URL and the
                            // local path, in that order.
                            var foundRow = Reporter.Rows.Find(new[]
                                {item.GetFullUrl(), path});
                            if (foundRow != null)
                            {
                                // Column 1 of the found Reporter row supplies the comparison text
                                // as it is stored. When no row is found, or the item does not
                                // exist, DateTime.MinValue formatted with the current culture is
                                // used.
                                modifiedText = foundRow[1].ToString();
                            }
                            else
                            {
                                DateTime minDate = DateTime.MinValue;
                                modifiedText = minDate.ToString();
                            }
                        }
                        else
                        {
                            System.DateTime minDate = System.DateTime.MinValue;
                            modifiedText = minDate.ToString();
                        }

                        filter = Resources.Messages.bwt() + modifiedText + Resources.Messages.bwu();
                        matchingRows = mainTable.Select(filter);
                    }
                    else if (ImportSettings.dkx.IncludeMoved)
                    {
                        var selectFilter = string.Empty;
                        // Every range expression below names the bwv column between the start and
                        // end dates. In each case the finished expression replaces a placeholder
                        // that is specific to the branch, inside the template for that branch.
                        string columnName = Resources.Messages.bwv();
                        var template = "";
                        DateTime startDate;
                        DateTime endDate;
                        string rangeExpression;
                        if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.ThisWeek)
                        {
                            template = Resources.Messages.bww();
                            GetDateRange(DateRangeEnum.WithinThisWeek, out startDate, out endDate);
                            // ToShortDateString uses the current culture, so the dates inside the
                            // filter follow the machine's short date pattern.
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxa(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.ThisMonth)
                        {
                            template = Resources.Messages.bxb();
                            GetDateRange(DateRangeEnum.WithinThisMonth, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxc(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.LastWeek)
                        {
                            template = Resources.Messages.bxd();
                            GetDateRange(DateRangeEnum.WithinLastWeek, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxe(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.LastMonth)
                        {
                            template = Resources.Messages.bxf();
                            GetDateRange(DateRangeEnum.WithinLastMonth, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxg(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.Today)
                        {
                            template = Resources.Messages.bxh();
                            GetDateRange(DateRangeEnum.ChangedOnToday, out startDate, out endDate);
                            // Today and Yesterday use only the end date of the range GetDateRange
                            // returns; the start date is not part of the expression.
                            rangeExpression = Resources.Messages.bxi() + endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxj(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.Yesterday)
                        {
                            template = Resources.Messages.bxk();
                            GetDateRange(DateRangeEnum.ChangedOnYesterday, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bxi() + endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxl(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.Last7days)
                        {
                            template = Resources.Messages.bxm();
                            GetDateRange(DateRangeEnum.LastOneWeek, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxn(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.Last14days)
                        {
                            template = Resources.Messages.bxo();
                            GetDateRange(DateRangeEnum.LastTwoWeek, out startDate, out endDate);
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxp(), rangeExpression);
                        }
                        else if (ImportSettings.dkx.ChangedWithin == ChangeFilter.ChangedTypes.LastNDays)
                        {
                            // Both dates start at MinValue, so if the block below throws, the
                            // filter is built from MinValue for both ends.
                            endDate = DateTime.MinValue;
                            startDate = DateTime.MinValue;
                            try
                            {
                                endDate = DateTime.Today.Date;
                                int days;
                                // The TryParse result is ignored. Text that does not parse leaves
                                // days at 0, so the range is today only. FilterText "30" gives a
                                // range from today minus 30 days to today.
                                int.TryParse(ImportSettings.dkx.FilterText, out days);
                                startDate = DateTime.Today.Date.AddDays(-(days));
                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bxq(), ex.Message);
                            }

                            template = Resources.Messages.bxr();
                            rangeExpression = Resources.Messages.bwx() + startDate.ToShortDateString() + Resources.Messages.bwy() + columnName + Resources.Messages.bwz() +
                                  endDate.ToShortDateString() + Resources.Messages.bwc();
                            selectFilter = template.Replace(Resources.Messages.bxs(), rangeExpression);
                        }

                        // If ChangedWithin matched none of the branches, selectFilter is still
                        // empty. DataTable.Select with an empty filter returns every row, which
                        // here means the single row, if one was added.
                        matchingRows = mainTable.Select(selectFilter);
                    }

                    // matchingRows is null when none of IncludeDeleted, IncludeModified or
                    // IncludeMoved is set. In that case, or when the single row failed the filter,
                    // the file is reported through MetadataWriter.asa and not processed further.
                    if ((matchingRows == null || matchingRows.Length != 1))
                    {
                        proceed = false;
                        MetadataWriter.asa(entryId, Resources.Messages.н(), 1d, true, FileHelper.GetFileSize(path));
                    }
                }

                if (proceed)
                {
                    if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                    {
                        // sizeKb is filled only for task types other than bfo and bfw. For those
                        // two types it stays 0 in every record written below.
                        sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));

                        try
                        {
                            if ((_x64updater != null && _x64updater.CanUpdateSystemMetadata))
                            {
                                var extensionFilter = new ExtensionFilter();
                                extensionFilter.bap = System.IO.Path.GetExtension(path);
                                // Path.GetExtension returns the extension with its leading
                                // separator. If the value starts with the bkq text, its first
                                // character is removed before the comparison.
                                extensionFilter.bap = extensionFilter.bap.StartsWith(Resources.Messages.bkq()) ? extensionFilter.bap.Remove(0, 1) : extensionFilter.bap;
                                // The file is blocked when any entry of BlockedFileTypeList passes
                                // extensionFilter.baq.
                                if (_x64updater.BlockedFileTypeList().Where(extensionFilter.baq)
                                    .Select(delegate(string extension)
                                    {
                                        return extension;
                                    }).Count() > 0)
                                {
                                    // Code -2 is shared by the extension, size and quota skips.
                                    // Only Remarks tells the three apart.
                                    record.Result = -2;
                                    if (IsTaskValidationRun)
                                    {
                                        record.Status = Resources.Messages.bfq();
                                    }
                                    else
                                    {
                                        record.Status = Resources.Messages.bpw();
                                    }

                                    record.Remarks = Resources.Messages.bxv();
                                    // These skips are recorded against ResultStream's URL, while
                                    // the later gates use the URL of the item's list.
                                    RecordFileWithSize(id, ResultStream.GetFullUrl(), sizeKb);
                                    WriteMainEntry(record);
                                    return false;
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // A failure in the blocked-type check is logged and processing
                            // continues to the size check, so an exception here does not skip the
                            // file.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), Resources.Messages.bxw(), ex.Message);
                        }

                        try
                        {
                            if ((_x64updater != null && _x64updater.CanUpdateSystemMetadata))
                            {
                                var maxSizeMb = _x64updater.MaximumFileUploadLimit;
                                // A MaximumFileUploadLimit of 0 turns the size check off.
                                if (maxSizeMb != 0)
                                {
                                    // The limit is multiplied by 1024 and compared with sizeKb.
                                    // For example, a limit of 250 gives 256000, so a file of
                                    // 300000 KB is skipped.
                                    if ((maxSizeMb * 1024) < sizeKb)
                                    {
                                        record.Result = -2;
                                        if (IsTaskValidationRun)
                                        {
                                            record.Status = Resources.Messages.bfq();
                                        }
                                        else
                                        {
                                            record.Status = Resources.Messages.bpw();
                                        }

                                        record.Remarks = Resources.Messages.bxx();
                                        RecordFileWithSize(id, ResultStream.GetFullUrl(), sizeKb);
                                        WriteMainEntry(record);
                                        return false;
                                    }
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), Resources.Messages.bxy(), ex.Message);
                        }

                        try
                        {
                            // The quota check runs only when xFLKoZ, cast to int, is 2 or more.
                            if ((int) QuotaController.RequestManager.xFLKoZ() >= 2)
                            {
                                var fileSize = FileHelper.GetFileSize(path);
                                // duplicateBytes is multiplied by 1024 and the file's own size is
                                // added. For example, 2048 and a 500000-byte file give 2097152 +
                                // 500000 = 2597152, which is passed to the quota test.
                                var requiredBytes = ((duplicateBytes * 1024d) + fileSize);
                                var quotaExceeded = QuotaController.MaximumFileUploadLimitViolated(requiredBytes, true);
                                if (quotaExceeded)
                                {
                                    record.Result = -2;
                                    if (IsTaskValidationRun)
                                    {
                                        record.Status = Resources.Messages.bfq();
                                    }
                                    else
                                    {
                                        record.Status = Resources.Messages.bpw();
                                    }

                                    record.Remarks = Resources.Messages.bxz();
                                    RecordFileWithSize(id, ResultStream.GetFullUrl(), sizeKb);
                                    WriteMainEntry(record);
                                    // Unlike the blocked-type and size skips, a quota skip also
                                    // writes an error log entry after the record is written.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bto(), Resources.Messages.btr(),
                                        Resources.Messages.bya());
                                    return false;
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bto(), Resources.Messages.btr(), Resources.Messages.bxw(),
                                ex.Message);
                        }
                    }

                    // This branch handles a file whose remote item already exists, when
                    // IncludeAdded is off and xv casts to 0. It records result 20, or 8 in a
                    // validation run, and returns false.
                    if (((int) xv == 0 && !ImportSettings.dkx.IncludeAdded && item.ObjectExists()))
                    {
                        if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                        {
                            try
                            {
                                sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));
                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), Resources.Messages.byb(), path,
                                    ex.Message);
                            }
                        }

                        record.Result = 20;
                        record.Status = Resources.Messages.byc();
                        if (IsTaskValidationRun)
                        {
                            // In a validation run the status text is copied into Remarks, and the
                            // result code 20 is replaced by 8.
                            record.Remarks = record.Status;
                            record.Result = 8;
                        }

                        record.dmo = System.DateTime.Now;
                        WriteMainEntry(record);
                        // This skip, like the metadata-rule skip below, is recorded with
                        // RecordFolderWithSize, while the other skips use RecordFileWithSize.
                        RecordFolderWithSize(id, item.GetList().GetFullUrl(), sizeKb);
                        return false;
                    }

                    // The name check and the length check both change their rules depending on
                    // whether the target web's RequestManager reports an Office 365 site.
                    if ((false ==
                         IsValidFileName(item.GetFullUrl(),
                             item.GetWeb().RequestManager.IsOffice365Site())))
                    {
                        if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                        {
                            try
                            {
                                sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));
                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), Resources.Messages.byb(), path,
                                    ex.Message);
                            }
                        }

                        record.dmo = System.DateTime.Now;
                        // Result -7 marks an invalid file name. Its status follows the same
                        // validation-run choice, bfq or bpw, as the -2 skips.
                        record.Result = -7;
                        record.Remarks = Resources.Messages.bwj();
                        if (IsTaskValidationRun)
                        {
                            record.Status = Resources.Messages.bfq();
                        }
                        else
                        {
                            record.Status = Resources.Messages.bpw();
                        }

                        WriteMainEntry(record);
                        RecordFileWithSize(id, item.GetList().GetFullUrl(), sizeKb);
                        return false;
                    }

                    if ((false ==
                         IsWithinLengthLimits(item.GetFullUrl(),
                             item.GetWeb().RequestManager.IsOffice365Site())))
                    {
                        if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                        {
                            // There is no local try block here, so a failure in GetFileSize goes
                            // to the outer catch. The method then returns false without writing
                            // the -8 record.
                            sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));
                        }

                        record.Result = -8;
                        record.dmo = System.DateTime.Now;

                        if (IsTaskValidationRun)
                        {
                            // A length-limit skip uses the byd status in a validation run, unlike
                            // the bfq status used by the other skips.
                            record.Status = Resources.Messages.byd();
                        }
                        else
                        {
                            record.Status = Resources.Messages.bpw();
                        }

                        if (item.GetWeb().RequestManager.IsOffice365Site())
                        {
                            // The remark differs by site type, so that the reported limit matches
                            // the check IsWithinLengthLimits applied.
                            record.Remarks = Resources.Messages.bye();
                        }
                        else
                        {
                            record.Remarks = Resources.Messages.dpa();
                        }

                        WriteMainEntry(record);
                        RecordFileWithSize(id, item.GetList().GetFullUrl(), sizeKb);
                        return false;
                    }

                    if ((ImportSettings.dkv.dig))
                    {
                        // ReplaceDateTokens runs before the row is rebuilt, and the row is built
                        // again here whether or not the change-filter stage already built one.
                        ReplaceDateTokens(item, path);
                        if (mainTable != null)
                        {
                            // If mainTable is null, row keeps whatever the change-filter stage
                            // left. That is null when that stage did not run.
                            row = mainTable.NewRow();
                            row = CopyRowToTable(FindRecordRow(path, folder, id, false), row, false);
                            if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                            {
                                FileInfo fileInfo = null;
                                try
                                {
                                    bool pathTooLong = false;
                                    try
                                    {
                                        fileInfo = new System.IO.FileInfo(path);
                                    }
                                    catch (System.IO.PathTooLongException)
                                    {
                                        pathTooLong = true;
                                    }

                                    row = FillFileMetadata(filePath, row);
                                    row = FillExtendedMetadata(filePath, row);
                                    if (pathTooLong)
                                    {
                                        try
                                        {
                                            FileHelper.GetFileNameOnly(path, false);
                                            string folderName = FileHelper.GetFolderName(path);
                                            DirectoryProperties details = FileHelper.GetFileDetails(path);
                                            row =
                                                FillDataRow(details.ph2Z7, details.dic, details.dib, folderName, details.did / 1024L, details.die,
                                                    false, row);
                                        }
                                        catch (System.Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bxu(),
                                                ex.Message, ex.StackTrace);
                                            result = false;
                                        }
                                    }
                                    else
                                    {
                                        row = FillDataRow(fileInfo.CreationTime, fileInfo.LastWriteTime, fileInfo.LastAccessTime,
                                            fileInfo.Extension, fileInfo.Length / 1024L, fileInfo.Name, false, row);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), ex.Message,
                                        ex.StackTrace);
                                    result = false;
                                }
                            }
                        }

                        // ruleResult starts as ErrorOccurred, so it keeps that value when
                        // OutputPath is empty and the rule is never evaluated. In that case result
                        // is still set to true.
                        var ruleResult = MetadataRuleValidationResult.ErrorOccurred;
                        var ruleMessage = string.Empty;

                        if (ImportSettings.dkv.dig && false == string.IsNullOrEmpty(OutputPath))
                        {
                            // dih chooses the outcome that lets the file through. With dih set,
                            // only Satisfied passes; with it clear, only NotSatisfied passes. For
                            // example, dih set with NotSatisfied leaves result false, and the file
                            // is recorded with result 20.
                            ruleResult = ValidateMetadataRule(row, false, out ruleMessage);
                            if (ruleResult == MetadataRuleValidationResult.Satisfied)
                            {
                                if (ImportSettings.dkv.dih)
                                {
                                    result = true;
                                }
                            }
                            else if (ruleResult == MetadataRuleValidationResult.NotSatisfied)
                            {
                                if ((ImportSettings.dkv.dih == false))
                                {
                                    result = true;
                                }
                            }
                            else if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                result = false;
                            }
                        }
                        else
                        {
                            result = true;
                        }

                        if (false == result)
                        {
                            if (ruleResult == MetadataRuleValidationResult.ErrorOccurred)
                            {
                                if (TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw())
                                {
                                    sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));
                                }

                                // A rule evaluation error gives result -704, and
                                // ValidateMetadataRule's message is used as the remark.
                                record.Result = -704;
                                record.Status = Resources.Messages.bxt();
                                record.Remarks = ruleMessage;
                                record.dmo = System.DateTime.Now;

                                RecordFileWithSize(id, item.GetList().GetFullUrl(), sizeKb);
                            }
                            else
                            {
                                if ((TaskType != Resources.Messages.bfo() && TaskType != Resources.Messages.bfw()))
                                {
                                    sizeKb = BytesToKilobytes((FileHelper.GetFileSize(path)));
                                }

                                // A file that fails the rule is recorded as result 20 with the bfn
                                // status. In a validation run that status is also copied into
                                // Remarks.
                                record.Result = 20;
                                record.dmo = System.DateTime.Now;
                                if ((ImportSettings.dkv.dih))
                                {
                                    record.Status = Resources.Messages.bfn();
                                    if (IsTaskValidationRun)
                                    {
                                        record.Remarks = record.Status;
                                    }
                                }
                                else
                                {
                                    record.Status = Resources.Messages.bfn();
                                    if (IsTaskValidationRun)
                                    {
                                        record.Remarks = record.Status;
                                    }
                                }

                                RecordFolderWithSize(id, item.GetList().GetFullUrl(), sizeKb);
                            }

                            // The record is written once for both rule-failure cases, after the
                            // matching Record call has run.
                            WriteMainEntry(record);
                        }
                    }
                    else
                    {
                        // With dkv.dig off, a file that passed every gate above is accepted.
                        result = true;
                    }
                }
                else
                {
                    return false;
                }
            }
            catch (System.Exception ex)
            {
                // Any exception that escapes a stage is logged. The method then returns result as
                // it stood, which is false unless the rule stage had already set it to true.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bwp(), Resources.Messages.bpe(), ex.Message);
            }

            return result;
        }
    }
}
