/*
 * Decides whether a list, folder, item or file should be exported by loading its properties into a
 * one-row table and testing a configured filter expression against that row. Each ShouldExport
 * method, and ExportFolder, first copies the object's properties into shared private fields
 * through a Capture method. It then passes those fields to FillExportRow and calls EvaluateRule.
 * The Satisfied or NotSatisfied outcome, combined with the ExportIfRuleSatisfied setting, gives
 * the answer. Because those fields and CurrentRow are instance state, one instance handles one
 * object at a time. ExportFolder can also create a packaging directory and write folder metadata
 * XML through WriteMetadataFile, and ComputeDateRange turns a relative date choice into a from and
 * to date.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using Logging;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;
namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Tests one filter against CurrentRow by making it the only row of ResultTable and running
        /// DataTable.Select. The result is Satisfied when the filter is empty or matches the row,
        /// NotSatisfied when it does not match, and ErrorOccurred when there is no ResultTable or
        /// the select throws. Only on an exception does propValue get text: a message prefix
        /// followed by the exception message.
        /// </summary>
        private MetadataRuleValidationResult EvaluateRule(out string propValue, string xExpression, string xpath)
        {
            // ErrorOccurred is the starting value, so a null ResultTable returns ErrorOccurred
            // with propValue left empty.
            MetadataRuleValidationResult metadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
            propValue = "";
            if (ResultTable != null)
            {
                try
                {
                    // Clearing first leaves at most the current object's row in the table, so an
                    // earlier object's row can never match the filter.
                    ResultTable.Rows.Clear();
                    if (CurrentRow != null)
                    {
                        ResultTable.Rows.Add(CurrentRow);
                        // AcceptChanges marks the newly added row Unchanged in its DataRowState.
                        CurrentRow.AcceptChanges();
                    }
                    // The emptiness check is always on xExpression, even when UseAlternateFilter
                    // makes xpath the text that is actually selected with.
                    if (xExpression != string.Empty)
                    {
                        DataRow[] array = null;
                        // UseAlternateFilter picks which of the two strings is passed to Select as
                        // the filter expression.
                        if (UseAlternateFilter)
                        {
                            array = ResultTable.Select(xpath);
                        }
                        else
                        {
                            array = ResultTable.Select(xExpression);
                        }
                        // The table holds at most one row, so exactly one match means the current
                        // row passed the filter. No match, or no row at all, counts as
                        // NotSatisfied.
                        if (array != null && array.Length == 1)
                        {
                            metadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            metadataRuleValidationResult = MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                    else
                    {
                        metadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (Exception ex)
                {
                    metadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
                    // The logged entry carries the exception message and ListFilter, whichever
                    // filter was being evaluated.
                    propValue = ExportStrings.bqq() + ex.Message;
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bqr(), new object[] { ex.Message, ListFilter });
                }
            }
            return metadataRuleValidationResult;
        }

        /// <summary>
        /// Returns true when the attachment item should be exported. Its properties are captured
        /// into fields first, then the item rules are applied when they are enabled and present. If
        /// the rules are off, there are no item rules, or the pause flag is still set, the answer
        /// is true without any evaluation.
        /// </summary>
        public bool ShouldExportItem(AttachmentItem lstProperty, string FileFormatPath, string FileNameWithExt, double totalItemCnt)
        {
            bool result = false;
            // The captured fields are the arguments to FillExportRow below, so the capture has to
            // run before the row is built.
            this.CaptureItemContext(lstProperty);
            // A started export clears IsPaused here, so the rule check below runs. When the export
            // is paused and not started, the else branch returns true without testing any rule.
            if (IsStarted && IsPaused)
            {
                IsPaused = false;
            }

            try
            {
                if (ExportSettings.ItemRuleSettings.ApplyExportCondition && ExportSettings.ItemMetadataRules.Count > 0 && !IsPaused)
                {
                    // Rules are evaluated only while ConditionText is null or empty. With any text
                    // in it, result stays false, and the item is not exported while rules apply.
                    if (string.IsNullOrEmpty(ConditionText))
                    {
                        ReplaceTokens(lstProperty);
                        // The last argument is the object version as text. The zero-based fields
                        // captured above supply all the other values.
                        FillExportRow(ItemCreatedDate, ItemModifiedDate, ItemNumber, FileName2, Author, FileExtension, FileNameWithoutExtension, ModifiedBy, ItemDescription, ItemPath, WebId, ListId, false, RelativePath, FolderDepth, ParentItemId, RelativeUrl2, FolderUrl, ItemUrl, lstProperty.GetObjectVersion().ToString());

                        string propValue2 = string.Empty;
                        // Field values are added after FillExportRow, so the filter can refer to
                        // both the fixed columns and the list's own fields.
                        this.FillFieldValues(lstProperty);

                        if (CurrentRow != null && !string.IsNullOrEmpty(ItemFilter))
                        {
                            string isNull = Convert.ToString(CurrentRow[NameNormalizer.sq(ItemFilter)]);
                            string.IsNullOrEmpty(isNull);
                        }

                        MetadataRuleValidationResult metadataRuleValidationResult = EvaluateRule(out propValue2, ItemFilter, ItemAltFilter);

                        // Decision table: Satisfied exports only when ExportIfRuleSatisfied is
                        // true, and NotSatisfied exports only when it is false. ErrorOccurred
                        // never exports in either mode.
                        if (metadataRuleValidationResult == MetadataRuleValidationResult.Satisfied && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                        else if (metadataRuleValidationResult == MetadataRuleValidationResult.NotSatisfied && !ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                    }

                }
                else
                {
                    result = true;
                }

            }
            catch (Exception ex)
            {
                // Any exception is logged, and the result stays false, so the item is skipped.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqp(), ex.Message);

            }
            finally
            {
                // CurrentRow is dropped after every call, so the next object's evaluation cannot
                // see this row.
                CurrentRow = null;
            }
            return result;
        }

        /// <summary>
        /// Same decision as ShouldExportItem, but for an export job captured through
        /// CaptureFileContext. Its field values come from FillJobFieldValues. When nItemOrFolder is
        /// true, the file is exported after its context is captured, without any rule check.
        /// </summary>
        public bool ShouldExportFile(ExportJob lstProperty, string FileFormatPath, string FileNameWithExt, double totalItemCnt, bool nItemOrFolder)
        {
            bool result = false;
            this.CaptureFileContext(lstProperty);
            if (IsStarted && IsPaused)
            {
                IsPaused = false;
            }

            try
            {
                // This short-circuit is tested before the rule settings and the pause flag, so it
                // wins over any rule.
                if (nItemOrFolder)
                {
                    result = true;
                }
                else if (ExportSettings.ItemRuleSettings.ApplyExportCondition && ExportSettings.ItemMetadataRules.Count > 0 && !IsPaused)
                {
                    if (String.IsNullOrEmpty(ConditionText))
                    {
                        ReplaceTokens(lstProperty);
                        string painAway = string.Empty;

                        FillExportRow(ItemCreatedDate, ItemModifiedDate, ItemNumber, FileName2, Author, FileExtension, FileNameWithoutExtension, ModifiedBy, ItemDescription, ItemPath, WebId, ListId, false, RelativePath, FolderDepth, ParentItemId, RelativeUrl2, FolderUrl, ItemUrl, lstProperty.GetObjectVersion().ToString());
                        // FillJobFieldValues is the job counterpart of FillFieldValues used for
                        // items and folders.
                        this.FillJobFieldValues(lstProperty);

                        MetadataRuleValidationResult metadataRuleValidationResult = EvaluateRule(out painAway, ItemFilter, ItemAltFilter);

                        if (metadataRuleValidationResult == MetadataRuleValidationResult.Satisfied && ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                        else if (metadataRuleValidationResult == MetadataRuleValidationResult.NotSatisfied && !ExportSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                    }
                }
                else
                {
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqo(), ex.Message);
            }
            finally
            {
                // Unlike ShouldExportItem, CurrentRow is cleared here only when logColumnTable is not
                // null.
                if (logColumnTable != null)
                {
                    CurrentRow = null;
                }
            }
            return result;
        }

        /// <summary>
        /// Decides whether a whole list is exported, using the list rule settings and MetadataRules
        /// rather than the item ones. There is no pause or ConditionText check on this path, so
        /// when list rules are enabled and present, they are always evaluated.
        /// </summary>
        public bool ShouldExportList(DocumentEntry lstProperty)
        {
            bool result = false;
            this.CaptureListContext(lstProperty);

            try
            {
                if (ExportSettings.ListRuleSettings.ApplyExportCondition && ExportSettings.MetadataRules.Count > 0)
                {
                    // ClearOutput runs before the row is built, where the item and file paths call
                    // ReplaceTokens instead.
                    ClearOutput();
                    // A list has no created or modified date here, so both are the current time.
                    // The number column is 1.0, and the version column is a fixed string. Several
                    // arguments are still whatever the last item or folder capture left in the
                    // shared fields.
                    FillExportRow(DateTime.Now, DateTime.Now, 1.0, lstProperty.BYp5WZ(), lstProperty.RootFolder().__na9ab47c819acd40444456dc7(), FileExtension, FileNameWithoutExtension, ModifiedBy, lstProperty.RootFolder().GetLastModifiedBy(), lstProperty.RootFolder().GetLastModifiedBy(), WebId, ListId, false, RelativePath, FolderDepth, ParentItemId, RelativeUrl2, FolderUrl, ItemUrl, ExportStrings.ahy());
                    string painAway = string.Empty;

                    // ListFilter is the only filter for lists. The alternate filter is null, so
                    // lists rely on UseAlternateFilter being off.
                    MetadataRuleValidationResult metadataRuleValidationResult = EvaluateRule(out painAway, this.ListFilter, null);

                    if (metadataRuleValidationResult == MetadataRuleValidationResult.Satisfied && ExportSettings.ListRuleSettings.ExportIfRuleSatisfied)
                    {
                        result = true;
                    }
                    else if (metadataRuleValidationResult == MetadataRuleValidationResult.NotSatisfied && !ExportSettings.ListRuleSettings.ExportIfRuleSatisfied)
                    {
                        result = true;
                    }
                }
                else
                {
                    result = true;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqn(), ex.Message);
            }
            finally
            {
                if (lstProperty != null)
                {
                    lstProperty = null;
                }
            }
            return result;
        }

        /// <summary>
        /// Applies the folder rules in the same way as ShouldExportItem, using the folder fields
        /// and the folder filters. It then, independently of that answer, may create a packaging
        /// directory and write the folder's metadata file. Returns whether the folder passes the
        /// rules.
        /// </summary>
        public bool ExportFolder(ExportBatch folderProperty, string GenItemXMLFilePath, double totalItemCnt, Guid xListId)
        {
            bool result = false;
            // Sets FolderName and the other folder fields used by FillExportRow and, further down,
            // by the directory path.
            this.CaptureFolderContext(folderProperty);
            // The pause flag for folders is df, not IsPaused as in the item and file paths, so
            // df is the flag cleared here.
            if (IsStarted && df)
            {
                df = false;
            }
            try
            {
                // With folder rules off, no folder rules, or df still set, result is true without
                // any evaluation.
                if (ExportSettings.FolderRuleSettings.ApplyExportCondition && ExportSettings.FolderMetadataRules.Count > 0 && !df)
                {
                    if (string.IsNullOrEmpty(ConditionText))
                    {
                        ReplaceTokens(folderProperty);
                        string painAway = string.Empty;
                        // For a folder, the number column is 0.0 and the folder flag is true.
                        // FolderContentType goes in the position that ItemPath takes for items.
                        FillExportRow(FolderCreatedDate, FolderModifiedDate, 0.0, FolderName, FolderAuthor, FileExtension, FileNameWithoutExtension, FolderEditor, FolderDescription, FolderContentType, WebId, ListId, true, RelativePath, FolderDepth, ParentItemId, RelativeUrl2, FolderUrl, ItemUrl, ExportStrings.ahy());
                        FillFieldValues(folderProperty);

                        MetadataRuleValidationResult metadataRuleValidationResult = EvaluateRule(out painAway, FolderFilter, FolderAltFilter);
                        if (metadataRuleValidationResult == MetadataRuleValidationResult.Satisfied && ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                        else if (metadataRuleValidationResult == MetadataRuleValidationResult.NotSatisfied && !ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied)
                        {
                            result = true;
                        }
                    }
                }
                else
                {
                    result = true;
                }

                // Everything from here on runs whether or not the rule passed. An exception in
                // this part is logged, and the result already decided is still returned.
                if (folderProperty.GetContentType() != null)
                {
                    // Without a content type, FolderPath keeps the value from the previous folder,
                    // or from its initial empty string.
                    FolderPath = folderProperty.GetContentType().Id;
                }
                // The directory name is FolderName under the caller's output path, so it depends
                // on CaptureFolderContext having set FolderName.
                string currentFolderPath = Path.Combine(GenItemXMLFilePath, FolderName);
                // The outer test needs FolderPath to start with a configured prefix, compared
                // case-insensitively. It also needs at least one of these: top-level folders for
                // empty items are on, physical files are off, or the config value differs from 1.
                if ((FolderPath.StartsWith(ExportStrings.azk(), StringComparison.InvariantCultureIgnoreCase)) && (ExportSettings.FolderOptions.CreateTopLevelFolderForEmptyListItems || !ExportSettings.FileOptions.ExportPhysicalFile || ExportConfig.__n44743630dc4ac83e8f128480() != 1))
                {
                    // A directory is created, and packageFolderCreated set, only when both packaging options are
                    // on, physical files are exported and the directory does not exist yet. This
                    // means an existing folder is never created twice.
                    if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableDocumentSetPackaging && !DirectoryHelper.vq(currentFolderPath) && ExportSettings.FileOptions.ExportPhysicalFile)
                    {
                        DirectoryHelper.EnsureDirectory(currentFolderPath);
                        packageFolderCreated = true;
                    }
                    // The metadata file is written even when the packaging directory was not
                    // created here, but only within the outer prefix test.
                    if (ExportSettings.Metadata.CreateMetadataFile)
                    {
                        this.WriteMetadataFile(folderProperty, xListId, currentFolderPath);
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqm(), ex.Message);

            }
            finally
            {
                if (logColumnTable != null)
                {
                    CurrentRow = null;
                }
            }
            return result;
        }

        /// <summary>
        /// Turns a relative range choice into dates at midnight. Both outputs start as
        /// DateTime.MinValue. ChangedOnToday and ChangedOnYesterday set only dtToToDate, and any
        /// value not handled below leaves both at MinValue. Exceptions are logged, and the outputs
        /// keep whatever they held at that point.
        /// </summary>
        private void ComputeDateRange(DateRangeEnum objDateTime, out DateTime dtFromDate, out DateTime dtToToDate)
        {
            DayOfWeek dayOfWeek;
            DateTime date;
            dtFromDate = (dtToToDate = DateTime.MinValue);
            // ThisWeek runs from the latest Sunday to today. On a Wednesday, dtFromDate is three
            // days back. On a Sunday, both dates are today.
            if (objDateTime == DateRangeEnum.ThisWeek)
            {
                dtToToDate = DateTime.Today.Date;
                dayOfWeek = dtToToDate.DayOfWeek;
                try
                {
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            dtFromDate = dtToToDate;
                            break;
                        case DayOfWeek.Monday:
                            dtFromDate = dtToToDate.AddDays(-1.0);
                            break;
                        case DayOfWeek.Tuesday:
                            dtFromDate = dtToToDate.AddDays(-2.0);
                            break;
                        case DayOfWeek.Wednesday:
                            dtFromDate = dtToToDate.AddDays(-3.0);
                            break;
                        case DayOfWeek.Thursday:
                            dtFromDate = dtToToDate.AddDays(-4.0);
                            break;
                        case DayOfWeek.Friday:
                            dtFromDate = dtToToDate.AddDays(-5.0);
                            break;
                        case DayOfWeek.Saturday:
                            dtFromDate = dtToToDate.AddDays(-6.0);
                            break;
                        default:
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aij(), ExportStrings.aik());
                            break;
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aij(), ex.Message);
                }
                return;
            }
            // WithinThisMonth runs from the 1st to today. On the 17th, dtFromDate is today minus
            // 16 days, which is the 1st.
            if (objDateTime == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    dtToToDate = DateTime.Today.Date;
                    dtFromDate = dtToToDate.AddDays(-(dtToToDate.Day - 1));
                    return;
                }
                catch (Exception ex2)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.ail(), ex2.Message);
                    return;
                }
            }
            // WithinLastWeek is the full previous Sunday-to-Saturday week. On a Wednesday,
            // dtToToDate is the Saturday four days earlier. On a Sunday, it is yesterday.
            if (objDateTime == DateRangeEnum.WithinLastWeek)
            {
                date = DateTime.Today.Date;
                dayOfWeek = date.DayOfWeek;
                try
                {
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            dtToToDate = date.AddDays(-1.0);
                            break;
                        case DayOfWeek.Monday:
                            dtToToDate = date.AddDays(-2.0);
                            break;
                        case DayOfWeek.Tuesday:
                            dtToToDate = date.AddDays(-3.0);
                            break;
                        case DayOfWeek.Wednesday:
                            dtToToDate = date.AddDays(-4.0);
                            break;
                        case DayOfWeek.Thursday:
                            dtToToDate = date.AddDays(-5.0);
                            break;
                        case DayOfWeek.Friday:
                            dtToToDate = date.AddDays(-6.0);
                            break;
                        case DayOfWeek.Saturday:
                            dtToToDate = date.AddDays(-7.0);
                            break;
                    }
                    // Going six days back from that Saturday gives the Sunday that starts the same
                    // week.
                    dtFromDate = dtToToDate.AddDays(-6.0);
                }
                catch (Exception ex3)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aim(), ex3.Message);
                }
                return;
            }
            // WithinLastMonth covers the whole previous month. On the 17th, going back 17 days
            // reaches that month's last day, and going back a further day-count minus one reaches
            // its 1st.
            if (objDateTime == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    date = DateTime.Today.Date;
                    dtToToDate = date.AddDays(-date.Day);
                    dtFromDate = dtToToDate.AddDays(-(dtToToDate.Day - 1));
                    return;
                }
                catch (Exception ex4)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.ain(), ex4.Message);
                    return;
                }
            }
            // Only the end date is set. dtFromDate stays DateTime.MinValue.
            if (objDateTime == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    dtToToDate = DateTime.Today.Date;
                    return;
                }
                catch (Exception ex5)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aio(), ex5.Message);
                    return;
                }
            }
            // Only the end date, yesterday, is set. dtFromDate stays DateTime.MinValue.
            if (objDateTime == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    dtToToDate = DateTime.Today.Date.AddDays(-1.0);
                    return;
                }
                catch (Exception ex6)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aip(), ex6.Message);
                    return;
                }
            }
            // LastOneWeek is seven days counting today: today and the six days before it.
            if (objDateTime == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    dtToToDate = DateTime.Today.Date;
                    dtFromDate = dtToToDate.AddDays(-6.0);
                    return;
                }
                catch (Exception ex7)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.aiq(), ex7.Message);
                    return;
                }
            }
            // LastTwoWeek is fourteen days counting today, so dtFromDate is 13 days back.
            if (objDateTime == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    dtToToDate = DateTime.Today.Date;
                    dtFromDate = dtToToDate.AddDays(-13.0);
                }
                catch (Exception ex8)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bxg(), ex8.Message);
                }
            }
        }

        #region Gather item property values


        /// <summary>
        /// Fills the list-level fields used by ShouldExportList. ListId and WebId are emptied
        /// first, so a null list or a failed call leaves them empty rather than holding the
        /// previous list's values.
        /// </summary>
        private void CaptureListContext(DocumentEntry lstProperty)
        {
            ListId = string.Empty;
            WebId = string.Empty;
            try
            {
                if (lstProperty != null)
                {
                    ListId = lstProperty.GetListTemplateId().ToString();
                    WebId = lstProperty.__n44743630dc4ac83e8f128480().ToString();
                    // For a list, RelativeUrl2 and RelativePath are both the root folder's
                    // relative URL. Item and folder URLs are blanked, since a list row has
                    // neither.
                    RelativeUrl2 = lstProperty.RootFolder().RelativeUrl;
                    ParentItemId = lstProperty.BYp5WZ();
                    RelativePath = lstProperty.RootFolder().RelativeUrl;
                    ItemUrl = "";
                    FolderUrl = "";
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bqk(), ExportStrings.bql(), ex.Message);
            }
        }

        /// <summary>
        /// Copies an attachment item's properties into the shared fields read by ShouldExportItem.
        /// Some fields are reset to defaults first, so a missing object or a failing call leaves
        /// those defaults. Fields not reset, such as FileName2, FileNameWithoutExtension,
        /// ItemNumber and ItemUrl, keep the previous object's values when the object does not
        /// exist.
        /// </summary>
        private void CaptureItemContext(AttachmentItem lstProperty)
        {
            FileExtension = "";
            ItemCreatedDate = DateTime.Now;
            ItemModifiedDate = DateTime.Now;
            ItemPath = string.Empty;
            ItemDescription = string.Empty;
            Author = string.Empty;
            ListId = string.Empty;
            WebId = string.Empty;
            ModifiedBy = string.Empty;
            try
            {
                if (lstProperty.ObjectExists())
                {
                    ItemCreatedDate = lstProperty.GetTimeCreated();
                    ItemModifiedDate = lstProperty.GetTimeModified();
                    FileName2 = lstProperty.RpBinZ();
                    // The extension is everything after the last dot. For report.final.docx,
                    // FileExtension is docx and FileNameWithoutExtension is report.final. With no
                    // dot, FileExtension stays empty.
                    int num = FileName2.LastIndexOf('.');
                    if (num > -1)
                    {
                        FileExtension = FileName2.Substring(num + 1, FileName2.Length - (num + 1));
                        FileNameWithoutExtension = FileName2.Remove(num);
                    }
                    Author = lstProperty.__na9ab47c819acd40444456dc7();
                    ModifiedBy = lstProperty.__n4c7869d08b6753c8fb8f4e0c();
                    // ItemNumber takes the object's size, which is the number passed on to
                    // FillExportRow.
                    ItemNumber = lstProperty.GetObjectSize();
                    // The list-level fields are read through the item's own list, so they match
                    // the item even when no list capture has run.
                    ParentItemId = lstProperty.GetList().BYp5WZ();
                    ListId = lstProperty.GetList().GetListTemplateId().ToString();
                    WebId = lstProperty.GetList().__n44743630dc4ac83e8f128480().ToString();
                    ItemUrl = lstProperty.GetObjectUrl();
                    RelativeUrl2 = lstProperty.__nd8854e557838932bfe799d76().RelativeUrl;
                    ItemPath = lstProperty.wnHs5Z();
                    ItemDescription = lstProperty.__nfbb4381c5839b645d20d1643();
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqj(), ex.Message);
            }
        }

        /// <summary>
        /// Copies a folder's properties into the folder fields and the shared path fields used by
        /// ExportFolder. The per-folder name, dates and people are reset first. If any call throws,
        /// the remaining fields keep the values from the previous folder.
        /// </summary>
        private void CaptureFolderContext(ExportBatch folderProperty)
        {
            FileExtension = "";
            FolderCreatedDate = DateTime.Now;
            FolderModifiedDate = DateTime.Now;
            FolderAuthor = string.Empty;
            FolderName = string.Empty;
            FolderEditor = string.Empty;
            try
            {
                FolderName = folderProperty.RpBinZ();
                FolderCreatedDate = folderProperty.GetTimeCreated();
                FolderModifiedDate = folderProperty.GetTimeModified();
                FolderAuthor = folderProperty.__na9ab47c819acd40444456dc7();
                FolderEditor = folderProperty.__n4c7869d08b6753c8fb8f4e0c();
                // The list's full URL is cut off the front of the folder's full URL. For a list
                // ending in /L and a folder ending in /L/x/y, RelativePath becomes /x/y.
                RelativePath = folderProperty.GetFullUrl().Remove(0, folderProperty.GetList().GetFullUrl().Length);
                FolderUrl = folderProperty.RelativeUrl;
                ItemUrl = folderProperty.__nd8854e557838932bfe799d76().RelativeUrl;
                ParentItemId = folderProperty.GetList().BYp5WZ();
                RelativeUrl2 = folderProperty.GetList().GetServerRelativePath();
                // The depth is taken from the list-relative path before RelativePath is
                // overwritten on the next line. Moving this after that line would count the
                // folder's own relative URL instead.
                FolderDepth = CountPathDepth(RelativePath);
                RelativePath = folderProperty.GetRelativeUrl();
                FolderContentType = folderProperty.wnHs5Z();
                FolderDescription = folderProperty.__nfbb4381c5839b645d20d1643();
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqh(), ex.Message);
            }
        }

        /// <summary>
        /// Returns the number of slashes in the path. For example, /x/y gives 2, /x gives 1 and an
        /// empty string gives 0. A null path gives 1.
        /// </summary>
        private int CountPathDepth(string path)
        {
            int result = 1;
            if (path != null)
            {
                result = path.Split('/').Length - 1;
            }
            return result;
        }

        /// <summary>
        /// Job counterpart of CaptureItemContext, used by ShouldExportFile.
        /// FileNameWithoutExtension is emptied and never refilled here. ListId and WebId are not
        /// reset, so they keep earlier values when the object does not exist.
        /// </summary>
        private void CaptureFileContext(ExportJob lstProperty)
        {
            FileExtension = "";
            ItemCreatedDate = DateTime.Now;
            ItemModifiedDate = DateTime.Now;
            ItemPath = string.Empty;
            ItemDescription = string.Empty;
            Author = string.Empty;
            FileNameWithoutExtension = string.Empty;
            ModifiedBy = string.Empty;
            try
            {
                if (lstProperty.ObjectExists())
                {
                    ItemCreatedDate = lstProperty.GetTimeCreated();
                    ItemModifiedDate = lstProperty.GetTimeModified();
                    // The file name comes from GetSourceUrl, so the extension is whatever follows
                    // the last dot of that string.
                    FileName2 = GetSourceUrl(lstProperty);
                    int num = FileName2.LastIndexOf('.');
                    if (num > -1)
                    {
                        FileExtension = FileName2.Substring(num + 1, FileName2.Length - (num + 1));
                    }
                    Author = lstProperty.__na9ab47c819acd40444456dc7();
                    ModifiedBy = lstProperty.__n4c7869d08b6753c8fb8f4e0c();
                    ParentItemId = lstProperty.GetList().BYp5WZ();
                    ListId = lstProperty.GetList().GetListTemplateId().ToString();
                    WebId = lstProperty.GetList().__n44743630dc4ac83e8f128480().ToString();
                    ItemUrl = lstProperty.GetObjectUrl();
                    RelativeUrl2 = lstProperty.__nd8854e557838932bfe799d76().RelativeUrl;
                    ItemPath = lstProperty.wnHs5Z();
                    ItemDescription = lstProperty.__nfbb4381c5839b645d20d1643();
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqi(), ex.Message);
            }
        }

        #endregion
        #region Create metdata for list folder items
        /// <summary>
        /// Extracts the list item properties XML for a folder and, for each child entry, builds a
        /// name-to-value dictionary that it passes to WriteItemExport. It then saves the whole XML
        /// document as the folder's metadata file. Any failure, including a malformed document or a
        /// missing attribute, is logged once, and the rest of the folder is abandoned.
        /// </summary>
        private void WriteMetadataFile(ExportBatch folderProperty, Guid listId, string GenFolderXMLFilePath)
        {
            try
            {
                Dictionary<string, string> dictFolderProps = new Dictionary<string, string>();
                // The property text is looked up by a fixed key. A missing key throws and is
                // caught below.
                string innerXml = folderProperty.GetListItemProperties()[ExportStrings.bpw()].ToString();
                if (innerXml.Contains(ExportStrings.bpx()))
                {
                    // Only the text from the first marker onward is kept, and two configured
                    // substrings are removed from it before parsing.
                    string xmlStr = innerXml.Substring(innerXml.IndexOf(ExportStrings.bpx()));
                    xmlStr = xmlStr.Replace(ExportStrings.bpy(), "");
                    xmlStr = xmlStr.Replace(ExportStrings.bpz(), "");
                    if (xmlStr.Contains(ExportStrings.bqa()))
                    {
                        xmlStr = xmlStr.Substring(0, xmlStr.LastIndexOf(ExportStrings.bqa()) + 21);
                    }
                    XmlDocument xDc = new XmlDocument();
                    xDc.LoadXml(xmlStr);
                    // The entries are the children of the document element's second child node. A
                    // document with fewer than two children throws here.
                    XmlNodeList nodelist = xDc.DocumentElement.ChildNodes.Item(1).ChildNodes;
                    // A per-file writer left open earlier is closed before this folder's entries,
                    // so they do not go to it.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && MetadataFileWriter != null)
                    {
                        MetadataFileWriter.Close();
                        MetadataFileWriter = null;
                    }
                    string strXmlFilePath;
                    // The loop casts every child node to XmlElement, so a non-element child throws
                    // and ends the whole method.
                    foreach (XmlElement node in nodelist)
                    {
                        // The attribute value is split on backslashes and needs at least three
                        // parts. Parts 0 and 2 are joined with a separator, and part 1 is left
                        // out.
                        string[] strFileUrl = node.Attributes[ExportStrings.bqb()].Value.ToString().Split('\\');
                        string strEncodedFileUrlPath = string.Concat(strFileUrl[0], ExportStrings.ι(), strFileUrl[2]);
                        // Dictionary.Add throws on a duplicate key. Two fields with the same
                        // display name, or one clashing with these fixed keys, abort the folder.
                        dictFolderProps.Add(ExportStrings.bxl(), node.Attributes[ExportStrings.bqc()].Value);
                        dictFolderProps.Add(ExportStrings.ajc(), strEncodedFileUrlPath);
                        dictFolderProps.Add(ExportStrings.ajj(), ParseMetadataDate(node.Attributes[ExportStrings.ajj()].Value, folderProperty).ToString());
                        dictFolderProps.Add(ExportStrings.bqd(), node.GetElementsByTagName(ExportStrings.bqd()).Item(0).InnerText);
                        foreach (XmlElement xElement in node.GetElementsByTagName(ExportStrings.bqe()).Item(0).ChildNodes)
                        {
                            XmlAttribute xtTypeAttr = xElement.GetAttributeNode(ExportStrings.aek());

                            FieldMapping objMetaHeader = ExportConfig.GetListFields().GetByInternalNameOrTitle(new Guid(xtTypeAttr.Value));
                            // For a multi-value entry, the marker is replaced and the text is
                            // split on semicolons. Only parts at odd positions (1, 3, 5 and so on)
                            // are kept. With four parts, the second and fourth remain. The new
                            // text is written back into xDc, so the saved file carries it as well.
                            if (xElement.InnerText.Contains(ExportStrings.bhk()))
                            {
                                xElement.InnerText = xElement.InnerText.Replace(ExportStrings.bhk(), ExportStrings.agf());
                                string[] lstDateValue = xElement.InnerText.Split(';');
                                int j = 1;
                                int lstCount = lstDateValue.Length;
                                string lstDateValues = string.Empty;
                                for (; j < lstCount; j = j + 2)
                                {
                                    lstDateValues = string.Format(ExportStrings.bqf(), lstDateValues, lstDateValue[j]);
                                }
                                xElement.InnerText = lstDateValues.TrimStart(';');
                            }
                            // Each field's key is the display name of the field whose GUID is the
                            // element's type attribute. A value that is not a GUID throws.
                            dictFolderProps.Add(objMetaHeader.GetDisplayName(), xElement.InnerText);
                        }
                        // Each entry is exported with its own dictionary, which is cleared
                        // afterwards so the next entry starts empty.
                        WriteItemExport(folderProperty.GetList(), folderProperty.GetListItemProperties(), folderProperty.GetFullUrl(), GenFolderXMLFilePath, listId, dictFolderProps);
                        dictFolderProps.Clear();
                    }
                    // Closing again after the loop means the per-file writer used for this
                    // folder's entries is not left open for the next object.
                    if (ExportSettings.Metadata.CreateMetadataForEachFile && MetadataFileWriter != null)
                    {
                        MetadataFileWriter.Close();
                        MetadataFileWriter = null;
                    }
                    // The file name is FolderName under the metadata export path. When
                    // FileHelper.vk is true for it and masking is on, GenerateAlternateFileName
                    // supplies a replacement name.
                    strXmlFilePath = string.Format(ExportStrings.amo(), ExportSettings.Metadata.MetadataFileExportPath, FolderName);
                    if (FileHelper.vk(strXmlFilePath) && ExportSettings.FileOptions.FileMaskingOption)
                    {
                        string parsedFileName2 = GenerateAlternateFileName(folderProperty, strXmlFilePath);
                        strXmlFilePath = string.Format(ExportStrings.amo(), ExportSettings.Metadata.MetadataFileExportPath, parsedFileName2);
                    }
                    // The document is written when FileHelper.vk is false for the path or
                    // overwriting is enabled. Otherwise, nothing is saved.
                    if (!FileHelper.vk(strXmlFilePath) || ExportSettings.FileOptions.FileOverWriteOption)
                    {
                        using (StreamWriter writer = FileHelper.va(strXmlFilePath, false, Encoding.UTF8))
                        {
                            xDc.Save(writer);
                            writer.Flush();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bqg(), ex.Message);
            }
        }

        /// <summary>
        /// Parses a date from folder metadata using the list's date format, then rebuilds it as
        /// text with a month name and parses that again under the list's locale. If the first parse
        /// fails, the current time is returned. If only the second step fails, the first parse is
        /// kept.
        /// </summary>
        private DateTime ParseMetadataDate(string strDateTime, ExportBatch listitemProperties)
        {
            DateTime dtVal = DateTime.Now;
            try
            {
                // With an empty, trimmed format built from the list's two settings, a free-form
                // invariant parse is used. Otherwise the text must match that format exactly.
                if (string.IsNullOrEmpty(string.Concat(listitemProperties.GetList().WUN5p().ToString(), ExportStrings.agf(), listitemProperties.GetList().__n44426c2bec2fe5b543838c49().ToString()).Trim()))
                {
                    dtVal = DateTime.Parse(strDateTime, CultureInfo.InvariantCulture);
                }
                else
                {
                    dtVal = DateTime.ParseExact(strDateTime, string.Concat(listitemProperties.GetList().WUN5p().ToString(), ExportStrings.agf(), listitemProperties.GetList().__n44426c2bec2fe5b543838c49().ToString()), CultureInfo.InvariantCulture);
                }
                // Index 0 is empty, so DateTime.Month (1 to 12) indexes the month names directly.
                string[] arrMonths = new string[]
                {
                    "",
                    ExportStrings.bpc(),
                    ExportStrings.bpd(),
                    ExportStrings.bxo(),
                    ExportStrings.bpe(),
                    ExportStrings.bpf(),
                    ExportStrings.bpg(),
                    ExportStrings.bph(),
                    ExportStrings.bpi(),
                    ExportStrings.bpj(),
                    ExportStrings.bpk(),
                    ExportStrings.bpl(),
                    ExportStrings.bpm()
                };

                strDateTime =
                    dtVal.ToString(ExportStrings.bpn())
                    + ExportStrings.agf()
                    + arrMonths[dtVal.Month]
                    + ExportStrings.agf()
                    + dtVal.ToString(ExportStrings.bpo())
                    + ExportStrings.agf()
                    + dtVal.ToString(ExportStrings.bpp())
                    + ExportStrings.bpq()
                    + dtVal.ToString(ExportStrings.bpr())
                    + ExportStrings.bpq()
                    + dtVal.ToString(ExportStrings.bps())
                    + ExportStrings.bpt();
                // The culture comes from the list's locale id. An unknown id throws, which is
                // caught and leaves dtVal from the first parse.
                CultureInfo CI = new CultureInfo(listitemProperties.GetList().GetLocaleId(), false);
                // When the rebuilt text does not parse, dtVal keeps the first parse.
                DateTime dtParsed;
                // AssumeUniversal treats the rebuilt text as UTC when it carries no offset, so the
                // value returned is converted to local time.
                if (DateTime.TryParse(strDateTime, CI, DateTimeStyles.AssumeUniversal, out dtParsed))
                {
                    dtVal = dtParsed;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.bpu(), ExportStrings.bpv(), ex.Message);

            }
            return dtVal;
        }
        #endregion

        /// <summary>
        /// Stores the folder and version switches and the source URL, creates a fresh export state,
        /// and loads the task settings. The same settings object is assigned to both ExportSettings
        /// and TaskSettings. Settings are assigned before the logger reads VerboseLoggingEnabled
        /// from them, and both schema builders run last.
        /// </summary>
        public ListExporter(string url, string userName, string password, ICredentials credentials, SPAuthenticationMode authenticationMode, bool includeFolders, bool includeVersions, string sourceUrl)
            : base(url, userName, password, credentials, authenticationMode)
        {
            IncludeFolders = includeFolders;
            IncludeVersions = includeVersions;
            SourceUrl2 = sourceUrl;
            ExportContextState = new ExportContracts.ExportState();
            ExportSettings = Pelvera.SPListX.Exporting.Model.TaskSettings.up(qr, taskMode);
            TaskSettings = ExportSettings;
            Logger.__n8ec7b088b65685efd37b75b6(ExportSettings.VerboseLoggingEnabled);
            ExportAudit.__n7c6805c69d6f2747d1d935f8();
            BuildSchema();
            BuildSchema2();
        }

        internal override void OnCleanup()
        {
        }

        #region Private Members
        private string ExportRootPath = string.Empty;
        private string FolderName = string.Empty;
        private string FileName2 = string.Empty;
        private DateTime ItemCreatedDate = DateTime.Now;
        private DateTime ItemModifiedDate = DateTime.Now;
        private DateTime FolderCreatedDate = DateTime.Now;
        private DateTime FolderModifiedDate = DateTime.Now;
        private string FolderAuthor = string.Empty;
        private string FolderDescription = string.Empty;
        private string FolderContentType = string.Empty;
        private string ItemPath = string.Empty;
        private string ItemDescription = string.Empty;
        private string Author = string.Empty;
        private string FileExtension = string.Empty;
        private string ListId = string.Empty;
        private string WebId = string.Empty;
        private string RelativePath = string.Empty;
        private string RelativeUrl2 = string.Empty;
        private string FolderUrl = string.Empty;
        private string ItemUrl = string.Empty;
        private string ParentItemId = string.Empty;
        private string FolderEditor = string.Empty;
        private string ModifiedBy = string.Empty;
        private string FileNameWithoutExtension = string.Empty;
        /// <summary>
        /// Filter expressions handed to EvaluateRule for lists, folders and items respectively, in
        /// DataTable.Select syntax.
        /// </summary>
        private string ListFilter = string.Empty;
        private string FolderFilter = string.Empty;
        private string ItemFilter = string.Empty;
        private string SiteTitle = string.Empty;
        private string ListTitle = string.Empty;
        private string ListUrl = string.Empty;
        /// <summary>
        /// Any non-empty text here makes ShouldExportItem, ShouldExportFile and ExportFolder skip
        /// rule evaluation and answer false when rules are enabled.
        /// </summary>
        private string ConditionText = "";
        private DataTable ListSchema = new DataTable();
        private bool UseDefaults = true;
        private XmlReaderSettings XmlSettings = new XmlReaderSettings();
        private string ServerUrl = string.Empty;
        private string ExportFileName = string.Empty;
        private string MetadataFileName = string.Empty;
        private string ExportStatus = string.Empty;
        private DataTable ItemTable = new DataTable();
        private TemplateManager Templates = new TemplateManager();
        private string SavedPath = string.Empty;
        private string LastError = string.Empty;
        private string Separator = "";
        private string Prefix = "";
        private string Suffix = "";
        private string SourceUrl2 = "";
        private int MaxRetries = 15;
        private int RetryDelay = 15;
        /// <summary>
        /// Set from the folder content type id in ExportFolder and tested against a prefix there to
        /// decide on directory and metadata output.
        /// </summary>
        private string FolderPath = string.Empty;
        private string ParentPath = string.Empty;
        private ItemRowSource ProgressReporter = new ItemRowSource();
        private ExportItemSource Throttle = new ExportItemSource();
        private DateTime StartTime = DateTime.Now;
        private DateTime LastActivity = DateTime.Now;
        private DateTime EndTime = DateTime.Now;
        private string OutputSeparator = string.Empty;
        private string OutputPrefix = string.Empty;
        private string OutputSuffix = string.Empty;
        private string ErrorMessage = string.Empty;
        private bool IsExporting = true;
        private string FilePrefix = string.Empty;
        private string OutputDirectory = string.Empty;
        private string FileSuffix = string.Empty;
        private bool IsActive = true;
        private List<string> ExportedFiles = new List<string>();
        private List<string> SkippedFiles = new List<string>();
        private List<string> Errors = new List<string>();
        private ADSettings DirectorySettings = new ADSettings();
        private StringBuilder LogBuffer = new StringBuilder();
        private Dictionary<string, List<DateTime>> VersionHistory = new Dictionary<string, List<DateTime>>();
        private List<string> ChangedItems = new List<string>();
        private SearchServiceType SearchType = (SearchServiceType)3;
        private string CurrentItemKey = string.Empty;
        private ExportContracts.ExportClient ExportFilter = new ExportContracts.ExportClient();
        private string SourceDirectory = "";
        private string TargetDirectory = "";
        private string PendingText = string.Empty;
        private string MetadataPath = string.Empty;
        private string ListRootUrl = "";
        private string Culture = string.Empty;
        private string TimeZoneId = string.Empty;
        private bool IsFileExport = true;
        private List<ListViewInformation> ViewList = new List<ListViewInformation>();
        private string ViewName = "";
        private string ExportTitle2 = ExportStrings.bpb();
        private long ExportId = 1L;
        private string CurrentStep = string.Empty;
        private bool IsEnabled = true;
        /// <summary>
        /// Set only from the constructor arguments.
        /// </summary>
        private bool IncludeFolders;
        private bool IncludeVersions;
        private ExportContracts.ExportState ExportContextState;
        private TaskSettings ExportSettings;
        #endregion
    }
}
