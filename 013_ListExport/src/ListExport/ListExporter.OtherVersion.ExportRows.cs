/*
 * Builds rows for an export report and rewrites the configured filter text before each query. The
 * three ReplaceTokens overloads reset the shared CurrentRow and ResultTable, copy ItemFilter or
 * FolderFilter into ItemAltFilter or FolderAltFilter, and replace each placeholder they find with
 * a date clause. Those dates come from the object's last created or modified time, or from its row
 * in ExportHistory, and UseAlternateFilter is set when any placeholder was present. FillExportRow
 * and the three field-value fillers then write into that same CurrentRow, creating it from
 * ResultTable on first use, so a reset must come before filling the next row. All methods except
 * ClearOutput catch exceptions, log the message and return normally.
 */
using System;
using System.Collections;
using System.Data;
using System.Globalization;
using System.Web;
using System.Xml;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        /// <summary>
        /// Decides whether a target field type can take values of a source field type by checking
        /// the source against fixed groups; within a group, any listed target counts. For example,
        /// source abz accepts target abz or aym, while source ayn accepts only brv, so target ayn
        /// returns false for it.
        /// </summary>
        private bool MatchesFieldType(string targetType, string sourceType)
        {
            bool matches = false;
            try
            {
                // The first two groups are symmetric: each member, as source, accepts every member
                // of its own group as target.
                if (sourceType == ExportStrings.abz() || sourceType == ExportStrings.aym())
                {
                    matches = targetType == ExportStrings.abz() || targetType == ExportStrings.aym();
                }
                else if (sourceType == ExportStrings.aca() || sourceType == ExportStrings.ayk())
                {
                    matches = targetType == ExportStrings.aca() || targetType == ExportStrings.ayk();
                }
                else if (sourceType == ExportStrings.ayn())
                {
                    // This pairing is one-way. Source ayn needs target brv, but source brv is not
                    // listed, so it falls to the final branch and matches any target.
                    matches = targetType == ExportStrings.brv();
                }
                else if (sourceType == ExportStrings.aic())
                {
                    matches = targetType == ExportStrings.aic();
                }
                else if (sourceType == ExportStrings.aig() || sourceType == ExportStrings.bgq())
                {
                    // Target brw is accepted for the aig/bgq group. As a source, brw is not listed
                    // and so matches anything.
                    matches = targetType == ExportStrings.aig() || targetType == ExportStrings.bgq() || targetType == ExportStrings.brw();
                }
                else if (sourceType == ExportStrings.aie() || sourceType == ExportStrings.brr())
                {
                    matches = targetType == ExportStrings.aie() || targetType == ExportStrings.brr();
                }
                else if (sourceType == ExportStrings.aok())
                {
                    // Target acb is accepted for source aok, but acb as a source reaches the final
                    // branch and matches every target.
                    matches = targetType == ExportStrings.aok() || targetType == ExportStrings.acb();
                }
                else if (sourceType == ExportStrings.aid())
                {
                    matches = targetType == ExportStrings.aid();
                }
                else
                {
                    // Any source type not named above matches every target type, so only the
                    // listed types can ever produce false.
                    matches = true;
                }
            }
            catch (Exception ex)
            {
                // A failure inside the comparisons reports no match instead of throwing.
                matches = false;
                ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.brx(), ex.Message);
            }
            return matches;
        }

        /// <summary>
        /// Discards the row being built and empties ResultTable. Setting CurrentRow to null makes
        /// the next fill method create a fresh row through ResultTable.NewRow.
        /// </summary>
        private void ClearOutput()
        {
            if (this.CurrentRow != null)
            {
                this.CurrentRow.Delete();
                this.CurrentRow = null;
            }
            if (this.ResultTable != null)
            {
                // Removes every row already added to the table, not just the current one.
                this.ResultTable.Rows.Clear();
            }
        }

        /// <summary>
        /// Rebuilds ItemAltFilter for one attachment item from ItemFilter, replacing up to four
        /// placeholders: brj (created time), ayi (history run time, with title), brd (modified
        /// time) and bro (history run time, no title). It first resets the output row and table in
        /// the same way ClearOutput does. ListTitle ends as the title from the item's single
        /// history row, as adl when that lookup fails, or empty.
        /// </summary>
        private void ReplaceTokens(AttachmentItem item)
        {
            // Cleared outside the try, so even a failed call leaves no title from the previous
            // item.
            this.ListTitle = string.Empty;
            try
            {
                // Starts false; each placeholder found sets it back to true, so a filter without
                // placeholders leaves it false.
                this.UseAlternateFilter = false;
                if (this.CurrentRow != null)
                {
                    this.CurrentRow.Delete();
                    this.CurrentRow = null;
                }
                if (this.ResultTable != null)
                {
                    this.ResultTable.Rows.Clear();
                }
                // Starts from ItemFilter's text on every call, so each item's replacements start
                // from the unreplaced placeholders instead of from the previous item's result.
                this.ItemAltFilter = this.ItemFilter.ToString();
                if (this.ItemAltFilter.Contains(ExportStrings.brj()))
                {
                    this.UseAlternateFilter = true;
                    DateTime createdTime;
                    // One second is added to the last created time before it is formatted, so a
                    // last value of 10:15:30 is written as 10:15:31. With no previous export,
                    // DateTime.MinValue is used.
                    if (item.HasPreviousExport())
                    {
                        createdTime = item.GetLastCreatedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        createdTime = DateTime.MinValue;
                    }
                    // String.Replace changes every occurrence of the placeholder. The time is
                    // formatted with the ahw format string and wrapped between brk and aoz.
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.brj(), ExportStrings.brk() + createdTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                // This placeholder is the only one that resets the item's status and can set
                // ListTitle.
                if (this.ItemAltFilter.Contains(ExportStrings.ayi()))
                {
                    this.UseAlternateFilter = true;
                    DataRow[] rows = null;
                    item.ResetStatus();
                    string lastRunTime;
                    if (item.HasPreviousExport())
                    {
                        // Looks up history rows with a filter expression made of brc plus the
                        // formatted item id. Only exactly one match is used: column 1 gives the
                        // run-time text and column 3 gives the title.
                        rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(item.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            object[] itemArray = rows[0].ItemArray;
                            lastRunTime = itemArray[1].ToString();
                            this.ListTitle = itemArray[3].ToString();
                        }
                        else
                        {
                            // With zero or several matching rows, the run time falls back to
                            // DateTime.MinValue and the title to adl. That minimum value is
                            // formatted with the current culture's default pattern, not the ahw
                            // format used for the created and modified times.
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                            this.ListTitle = ExportStrings.adl();
                        }
                    }
                    else
                    {
                        // When there is no previous export, ListTitle stays empty, so the
                        // replacement without a title is used below.
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    // A non-empty title picks the longer replacement that adds brh, the title and
                    // age. Otherwise the clause closes with brm.
                    if (!string.IsNullOrEmpty(this.ListTitle))
                    {
                        this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.ayi(), ExportStrings.brl() + lastRunTime + ExportStrings.brh() + this.ListTitle + ExportStrings.age());
                    }
                    else
                    {
                        this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.ayi(), ExportStrings.brl() + lastRunTime + ExportStrings.brm());
                    }
                }
                if (this.ItemAltFilter.Contains(ExportStrings.brd()))
                {
                    this.UseAlternateFilter = true;
                    DateTime modifiedTime;
                    if (item.HasPreviousExport())
                    {
                        // Same one-second step as the created time, applied to the last modified
                        // time, with the brn prefix below.
                        modifiedTime = item.GetLastModifiedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        modifiedTime = DateTime.MinValue;
                    }
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.brd(), ExportStrings.brn() + modifiedTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                // Reads only the run-time column of the history row and never touches ListTitle.
                if (this.ItemAltFilter.Contains(ExportStrings.bro()))
                {
                    this.UseAlternateFilter = true;
                    string lastRunTime;
                    if (item.HasPreviousExport())
                    {
                        // Uses the same single-row rule as the ayi branch; any other match count
                        // falls back to DateTime.MinValue as text.
                        DataRow[] rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(item.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            lastRunTime = rows[0].ItemArray[1].ToString();
                        }
                        else
                        {
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    // The run time is inserted as the raw text from the history table, between brp
                    // and aoz.
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.bro(), ExportStrings.brp() + lastRunTime + ExportStrings.aoz());
                }
            }
            catch (Exception ex)
            {
                // After an exception, ItemAltFilter keeps whatever replacements finished, and
                // UseAlternateFilter may already be true.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.brq(), ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds ItemAltFilter for an export job in the same way as the item overload, but with
        /// placeholders bra, ayi, brd and brf, and with brb and bre as prefixes. When the history
        /// lookup does not find exactly one row, ListTitle stays empty rather than becoming adl.
        /// The untitled ayi clause then closes with aoz.
        /// </summary>
        private void ReplaceTokens(ExportJob job)
        {
            // Cleared before the try, so a job whose history has no title never reuses an earlier
            // title.
            this.ListTitle = string.Empty;
            try
            {
                this.UseAlternateFilter = false;
                if (this.CurrentRow != null)
                {
                    this.CurrentRow.Delete();
                    this.CurrentRow = null;
                }
                if (this.ResultTable != null)
                {
                    this.ResultTable.Rows.Clear();
                }
                // Each call starts again from ItemFilter, so placeholders replaced for one job are
                // present again for the next.
                this.ItemAltFilter = this.ItemFilter.ToString();
                if (this.ItemAltFilter.Contains(ExportStrings.bra()))
                {
                    this.UseAlternateFilter = true;
                    DateTime createdTime;
                    if (job.HasPreviousExport())
                    {
                        // One second past the job's last created time, or DateTime.MinValue when
                        // the job has no previous export.
                        createdTime = job.GetLastCreatedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        createdTime = DateTime.MinValue;
                    }
                    // Every occurrence of bra becomes brb, the ahw-formatted time and aoz.
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.bra(), ExportStrings.brb() + createdTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                if (this.ItemAltFilter.Contains(ExportStrings.ayi()))
                {
                    DataRow[] rows = null;
                    this.UseAlternateFilter = true;
                    // The status is reset only when the ayi placeholder is present, before the
                    // history lookup.
                    job.ResetStatus();
                    string lastRunTime;
                    if (job.HasPreviousExport())
                    {
                        // Exactly one history row must match brc plus the formatted job id. Column
                        // 1 supplies the run time and column 3 the title.
                        rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(job.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            object[] itemArray = rows[0].ItemArray;
                            lastRunTime = itemArray[1].ToString();
                            this.ListTitle = itemArray[3].ToString();
                        }
                        else
                        {
                            // ListTitle is not assigned here, so the clause without a title is
                            // used below.
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    if (!string.IsNullOrEmpty(this.ListTitle))
                    {
                        // The closing string after the title is the same one the item version
                        // appends after its title.
                        this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.ayi(), ExportStrings.brb() + lastRunTime + ExportStrings.brh() + this.ListTitle + ExportStrings.age());
                    }
                    else
                    {
                        // With no title, the clause uses the same brb prefix and aoz ending as the
                        // created-time clause.
                        this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.ayi(), ExportStrings.brb() + lastRunTime + ExportStrings.aoz());
                    }
                }
                if (this.ItemAltFilter.Contains(ExportStrings.brd()))
                {
                    this.UseAlternateFilter = true;
                    DateTime modifiedTime;
                    if (job.HasPreviousExport())
                    {
                        // Modified-time clause: one second past the last modified time, written
                        // with the bre prefix.
                        modifiedTime = job.GetLastModifiedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        modifiedTime = DateTime.MinValue;
                    }
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.brd(), ExportStrings.bre() + modifiedTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                // Inserts the run-time text from column 1 of the single history row, or
                // DateTime.MinValue formatted in the current culture.
                if (this.ItemAltFilter.Contains(ExportStrings.brf()))
                {
                    this.UseAlternateFilter = true;
                    string lastRunTime;
                    if (job.HasPreviousExport())
                    {
                        DataRow[] rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(job.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            lastRunTime = rows[0].ItemArray[1].ToString();
                        }
                        else
                        {
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    this.ItemAltFilter = this.ItemAltFilter.Replace(ExportStrings.brf(), ExportStrings.bre() + lastRunTime + ExportStrings.aoz());
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under bri, and the partly replaced ItemAltFilter is left as it
                // stands.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bri(), ex.Message);
            }
        }

        /// <summary>
        /// Rebuilds FolderAltFilter from FolderFilter for a batch with the same placeholders and
        /// prefixes as the job overload, and resets the output row and table first. ListTitle is
        /// never read or written, and the ayi branch ignores the title column of the history row.
        /// </summary>
        private void ReplaceTokens(ExportBatch batch)
        {
            try
            {
                this.UseAlternateFilter = false;
                if (this.CurrentRow != null)
                {
                    this.CurrentRow.Delete();
                    this.CurrentRow = null;
                }
                if (this.ResultTable != null)
                {
                    this.ResultTable.Rows.Clear();
                }
                // Works on the folder filter pair, so ItemAltFilter is untouched by this overload.
                this.FolderAltFilter = this.FolderFilter.ToString();
                if (this.FolderAltFilter.Contains(ExportStrings.bra()))
                {
                    this.UseAlternateFilter = true;
                    DateTime createdTime;
                    if (batch.HasPreviousExport())
                    {
                        // Last created time plus one second, for example 08:00:59 becomes
                        // 08:01:00; DateTime.MinValue when there is no previous export.
                        createdTime = batch.GetLastCreatedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        createdTime = DateTime.MinValue;
                    }
                    this.FolderAltFilter = this.FolderAltFilter.Replace(ExportStrings.bra(), ExportStrings.brb() + createdTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                if (this.FolderAltFilter.Contains(ExportStrings.ayi()))
                {
                    DataRow[] rows = null;
                    this.UseAlternateFilter = true;
                    // Resets the batch status only when ayi is present.
                    batch.ResetStatus();
                    string lastRunTime;
                    if (batch.HasPreviousExport())
                    {
                        // Only column 1 of a single matching history row is used; the clause below
                        // always closes with aoz.
                        rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(batch.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            lastRunTime = rows[0].ItemArray[1].ToString();
                        }
                        else
                        {
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    this.FolderAltFilter = this.FolderAltFilter.Replace(ExportStrings.ayi(), ExportStrings.brb() + lastRunTime + ExportStrings.aoz());
                }
                if (this.FolderAltFilter.Contains(ExportStrings.brd()))
                {
                    this.UseAlternateFilter = true;
                    DateTime modifiedTime;
                    if (batch.HasPreviousExport())
                    {
                        // Last modified time plus one second, or DateTime.MinValue when there is
                        // no previous export.
                        modifiedTime = batch.GetLastModifiedTime().AddSeconds(1.0);
                    }
                    else
                    {
                        modifiedTime = DateTime.MinValue;
                    }
                    this.FolderAltFilter = this.FolderAltFilter.Replace(ExportStrings.brd(), ExportStrings.bre() + modifiedTime.ToString(ExportStrings.ahw()) + ExportStrings.aoz());
                }
                if (this.FolderAltFilter.Contains(ExportStrings.brf()))
                {
                    this.UseAlternateFilter = true;
                    string lastRunTime;
                    if (batch.HasPreviousExport())
                    {
                        // Same history lookup as the ayi branch; zero or several matching rows
                        // give the DateTime.MinValue text.
                        DataRow[] rows = this.ExportHistory.Select(ExportStrings.brc() + ValueFormatter.FormatFilterValue(batch.GetId()));
                        if (rows != null && rows.Length == 1)
                        {
                            lastRunTime = rows[0].ItemArray[1].ToString();
                        }
                        else
                        {
                            DateTime minValue = DateTime.MinValue;
                            lastRunTime = minValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime minValue = DateTime.MinValue;
                        lastRunTime = minValue.ToString();
                    }
                    this.FolderAltFilter = this.FolderAltFilter.Replace(ExportStrings.brf(), ExportStrings.bre() + lastRunTime + ExportStrings.aoz());
                }
            }
            catch (Exception ex)
            {
                // Logs under brg; FolderAltFilter keeps any replacements already made.
                ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.brg(), ex.Message);
            }
        }

        /// <summary>
        /// Writes the fixed file columns of one report row into CurrentRow, creating it from
        /// ResultTable if it is null. Nothing happens when IsReportEnabled is false or ResultTable
        /// is null. The row is only created and filled here; it is not added to ResultTable.
        /// </summary>
        private void FillExportRow(DateTime createdTime, DateTime modifiedTime, double fileSize, string accountName, string title, string fileName, string fileUrl, string folderPath, string contentType, string author, string editor, string versionLabel, bool isFolder, string checkedOutTo, double versionSize, string approvalStatus, string comments, string fileType, string location, string status)
        {
            // These defaults are overwritten before use whenever the table exists.
            DateTime createdDate = DateTime.MinValue;
            DateTime modifiedDate = DateTime.MinValue;
            if (this.IsReportEnabled)
            {
                try
                {
                    if (this.ResultTable != null)
                    {
                        if (this.CurrentRow == null)
                        {
                            this.CurrentRow = this.ResultTable.NewRow();
                        }
                        // ToLocalTime treats a DateTime of Unspecified kind as UTC. The local
                        // calendar day can therefore differ from the UTC day: 23:30 UTC in a zone
                        // ahead of UTC falls on the next local day.
                        createdDate = createdTime.ToLocalTime().Date;
                        modifiedDate = modifiedTime.ToLocalTime().Date;
                        // Each timestamp is stored twice: as a short local date string in one
                        // column and as the unchanged DateTime in another.
                        this.CurrentRow[ExportStrings.ajj()] = createdDate.ToShortDateString();
                        this.CurrentRow[ExportStrings.bqu()] = createdTime;
                        this.CurrentRow[ExportStrings.ajk()] = modifiedDate.ToShortDateString();
                        this.CurrentRow[ExportStrings.bqv()] = modifiedTime;
                        this.CurrentRow[ExportStrings.aif()] = fileSize;
                        // Both account columns are emptied first and only one is refilled below,
                        // so a reused row never keeps a stale account in the other column.
                        this.CurrentRow[ExportStrings.aiy()] = string.Empty;
                        this.CurrentRow[ExportStrings.aiz()] = string.Empty;
                        this.CurrentRow[ExportStrings.ait()] = checkedOutTo;
                        this.CurrentRow[ExportStrings.bqw()] = versionSize;
                        // Folders put accountName in column aiz and files put it in column aiy.
                        if (isFolder)
                        {
                            this.CurrentRow[ExportStrings.aiz()] = accountName;
                        }
                        else
                        {
                            this.CurrentRow[ExportStrings.aiy()] = accountName;
                        }
                        this.CurrentRow[ExportStrings.aja()] = title;
                        this.CurrentRow[ExportStrings.ajc()] = author;
                        this.CurrentRow[ExportStrings.ajd()] = contentType;
                        this.CurrentRow[ExportStrings.ajb()] = fileName;
                        this.CurrentRow[ExportStrings.air()] = fileUrl;
                        this.CurrentRow[ExportStrings.aje()] = folderPath;
                        this.CurrentRow[ExportStrings.agp()] = editor;
                        this.CurrentRow[ExportStrings.agq()] = versionLabel;
                        this.CurrentRow[ExportStrings.agr()] = approvalStatus;
                        this.CurrentRow[ExportStrings.ags()] = comments;
                        this.CurrentRow[ExportStrings.bqx()] = fileType;
                        this.CurrentRow[ExportStrings.ais()] = location;
                        this.CurrentRow[ExportStrings.aof()] = status;
                        // The same value from ExportConfig.GetSourceTitle is written to every row.
                        this.CurrentRow[ExportStrings.bqy()] = ExportConfig.GetSourceTitle();
                    }
                }
                catch (Exception ex)
                {
                    // A failed assignment, such as a missing column name, is logged, and the row
                    // keeps any columns already set.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bqz(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Fills CurrentRow with configured list-field values for one attachment item. For each
        /// display name in ExportSettings.FieldNameCollection it scans every FieldMapping; a
        /// mapping that matches ignoring case, and whose internal name is not the value of
        /// ExportStrings.κ(), gives both the lookup key and the column name. The value is then
        /// converted by the mapping's field type. A display name listed twice writes the same
        /// column twice.
        /// </summary>
        private void FillFieldValues(AttachmentItem item)
        {
            DateTime parsedDate = DateTime.MinValue;
            string key = string.Empty;
            string text = string.Empty;
            if (this.IsReportEnabled)
            {
                try
                {
                    if (this.ResultTable != null)
                    {
                        if (this.CurrentRow == null)
                        {
                            this.CurrentRow = this.ResultTable.NewRow();
                        }
                        // The work is settings entries times mappings, since the inner loop does
                        // not stop at the first match.
                        foreach (FieldNameCollection fieldNameCollection in this.ExportSettings.FieldNameCollection)
                        {
                            foreach (object obj in (CollectionBase)ExportConfig.GetFieldMappings())
                            {
                                FieldMapping mapping = (FieldMapping)obj;
                                if (string.Equals(fieldNameCollection.DisplayName, mapping.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && mapping.GetInternalName() != ExportStrings.κ())
                                {
                                    key = mapping.GetInternalName();
                                    // Convert.ToString turns a missing or null value into an empty
                                    // string, so the type branches below see "" rather than null.
                                    text = Convert.ToString(item.GetFieldValues()[key]);
                                    if (mapping.GetFieldType() == ExportStrings.aic())
                                    {
                                        // Parsed with the invariant culture and treated as UTC,
                                        // then the configured offset in minutes is subtracted
                                        // before taking the short date. For example, 02:00 with an
                                        // offset of 180 becomes 23:00 on the previous day, so the
                                        // date shown moves back one day.
                                        if (!string.IsNullOrEmpty(text) && DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            this.CurrentRow[key] = parsedDate.AddMinutes((double)(-(double)ExportConfig.GetTimeZoneOffset())).ToShortDateString();
                                        }
                                        else
                                        {
                                            // Empty or unparsable text stores a DateTime value,
                                            // whereas success stores a string.
                                            this.CurrentRow[key] = DateTime.MinValue;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aig())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // double.Parse uses the current culture and throws on
                                            // non-numeric text. The outer catch then ends the
                                            // whole loop, so later fields of this row stay
                                            // unwritten.
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            // An empty value stores the integer 0.
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.bgq())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aid())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // Text equal to ExportStrings.Ь() is written as ahz;
                                            // any other non-empty text is written as aht.
                                            if (text == ExportStrings.Ь())
                                            {
                                                this.CurrentRow[key] = ExportStrings.ahz();
                                            }
                                            else
                                            {
                                                this.CurrentRow[key] = ExportStrings.aht();
                                            }
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aie())
                                    {
                                        // For aie fields the value comes from the item's XML row
                                        // element, from an attribute named bqs plus the internal
                                        // name after HTML decoding. If the attribute is absent,
                                        // the text from GetFieldValues is used.
                                        XmlElement xmlElement = item.GetRowElement();
                                        string attributeName = HttpUtility.HtmlDecode(ExportStrings.bqs() + mapping.GetInternalName());
                                        if (xmlElement.HasAttribute(attributeName))
                                        {
                                            text = xmlElement.Attributes[attributeName].Value;
                                            // Keeps the text after the first aoz. When aoz is
                                            // absent, IndexOf returns -1 and Substring(0) keeps
                                            // the whole value; when aoz is at index 3, the result
                                            // starts at index 4.
                                            text = text.Substring(text.IndexOf(ExportStrings.aoz()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = text;
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.abz() || mapping.GetFieldType() == ExportStrings.ayl() || mapping.GetFieldType() == ExportStrings.aym() || mapping.GetFieldType() == ExportStrings.aca() || mapping.GetFieldType() == ExportStrings.ayk())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = NameNormalizer.Normalize(text);
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(text))
                                    {
                                        this.CurrentRow[key] = text;
                                    }
                                    else
                                    {
                                        this.CurrentRow[key] = "";
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Logged under bqt, like the batch and job variants, so the log does not show
                    // which kind of object failed.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bqt(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Same conversion rules as the attachment-item overload, but the values and XML row
        /// element come from the batch. It writes into the same CurrentRow, so an earlier fill for
        /// another object must be reset first.
        /// </summary>
        private void FillFieldValues(ExportBatch batch)
        {
            DateTime parsedDate = DateTime.MinValue;
            string key = string.Empty;
            string text = string.Empty;
            if (this.IsReportEnabled)
            {
                try
                {
                    if (this.ResultTable != null)
                    {
                        if (this.CurrentRow == null)
                        {
                            this.CurrentRow = this.ResultTable.NewRow();
                        }
                        foreach (FieldNameCollection fieldNameCollection in this.ExportSettings.FieldNameCollection)
                        {
                            foreach (object obj in (CollectionBase)ExportConfig.GetFieldMappings())
                            {
                                FieldMapping mapping = (FieldMapping)obj;
                                if (string.Equals(fieldNameCollection.DisplayName, mapping.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && mapping.GetInternalName() != ExportStrings.κ())
                                {
                                    key = mapping.GetInternalName();
                                    // The key is the mapping's internal name, which is used both
                                    // to read batch.GetFieldValues and as the column name in
                                    // CurrentRow.
                                    text = Convert.ToString(batch.GetFieldValues()[key]);
                                    if (mapping.GetFieldType() == ExportStrings.aic())
                                    {
                                        if (!string.IsNullOrEmpty(text) && DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            // Subtracts the configured offset in minutes from the
                                            // UTC-parsed time before taking the short date string.
                                            this.CurrentRow[key] = parsedDate.AddMinutes((double)(-(double)ExportConfig.GetTimeZoneOffset())).ToShortDateString();
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = DateTime.MinValue;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aig())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // Current-culture parse; bad input ends the loop
                                            // through the catch below.
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.bgq())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aid())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            if (text == ExportStrings.Ь())
                                            {
                                                this.CurrentRow[key] = ExportStrings.ahz();
                                            }
                                            else
                                            {
                                                this.CurrentRow[key] = ExportStrings.aht();
                                            }
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aie())
                                    {
                                        XmlElement xmlElement = batch.GetRowElement();
                                        string attributeName = HttpUtility.HtmlDecode(ExportStrings.bqs() + mapping.GetInternalName());
                                        if (xmlElement.HasAttribute(attributeName))
                                        {
                                            text = xmlElement.Attributes[attributeName].Value;
                                            // Keeps the text after the first aoz, or the whole
                                            // value when aoz does not occur.
                                            text = text.Substring(text.IndexOf(ExportStrings.aoz()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = text;
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.abz() || mapping.GetFieldType() == ExportStrings.ayl() || mapping.GetFieldType() == ExportStrings.aym() || mapping.GetFieldType() == ExportStrings.aca() || mapping.GetFieldType() == ExportStrings.ayk())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // The same five types as in the item overload are
                                            // normalized before storage.
                                            this.CurrentRow[key] = NameNormalizer.Normalize(text);
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(text))
                                    {
                                        this.CurrentRow[key] = text;
                                    }
                                    else
                                    {
                                        this.CurrentRow[key] = "";
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bqt(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Same conversion rules as FillFieldValues, with values and the XML row element taken from
        /// the export job. The row is created on demand and is not added to ResultTable.
        /// </summary>
        private void FillJobFieldValues(ExportJob job)
        {
            DateTime parsedDate = DateTime.MinValue;
            string key = string.Empty;
            string text = string.Empty;
            if (this.IsReportEnabled)
            {
                try
                {
                    if (this.ResultTable != null)
                    {
                        if (this.CurrentRow == null)
                        {
                            this.CurrentRow = this.ResultTable.NewRow();
                        }
                        foreach (FieldNameCollection fieldNameCollection in this.ExportSettings.FieldNameCollection)
                        {
                            foreach (object obj in (CollectionBase)ExportConfig.GetFieldMappings())
                            {
                                FieldMapping mapping = (FieldMapping)obj;
                                if (string.Equals(fieldNameCollection.DisplayName, mapping.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) && mapping.GetInternalName() != ExportStrings.κ())
                                {
                                    key = mapping.GetInternalName();
                                    // A missing key becomes "" through Convert.ToString, which
                                    // sends numeric fields to 0 and date fields to
                                    // DateTime.MinValue.
                                    text = Convert.ToString(job.GetFieldValues()[key]);
                                    if (mapping.GetFieldType() == ExportStrings.aic())
                                    {
                                        if (!string.IsNullOrEmpty(text) && DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out parsedDate))
                                        {
                                            // Timezone offset in minutes is subtracted after the
                                            // invariant, UTC-based parse, then the short date
                                            // string is stored.
                                            this.CurrentRow[key] = parsedDate.AddMinutes((double)(-(double)ExportConfig.GetTimeZoneOffset())).ToShortDateString();
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = DateTime.MinValue;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aig())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // An empty value gives 0; text that double.Parse
                                            // rejects stops the remaining fields through the outer
                                            // catch.
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.bgq())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = Convert.ToDouble(double.Parse(text));
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = 0;
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aid())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            if (text == ExportStrings.Ь())
                                            {
                                                this.CurrentRow[key] = ExportStrings.ahz();
                                            }
                                            else
                                            {
                                                this.CurrentRow[key] = ExportStrings.aht();
                                            }
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.aie())
                                    {
                                        // An exception here, such as a null row element, is caught
                                        // below and ends the remaining field writes for this job.
                                        XmlElement xmlElement = job.GetRowElement();
                                        string attributeName = HttpUtility.HtmlDecode(ExportStrings.bqs() + mapping.GetInternalName());
                                        if (xmlElement.HasAttribute(attributeName))
                                        {
                                            text = xmlElement.Attributes[attributeName].Value;
                                            // Text after the first aoz is kept; without aoz the
                                            // attribute value is kept whole.
                                            text = text.Substring(text.IndexOf(ExportStrings.aoz()) + 1);
                                        }
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            this.CurrentRow[key] = text;
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (mapping.GetFieldType() == ExportStrings.abz() || mapping.GetFieldType() == ExportStrings.ayl() || mapping.GetFieldType() == ExportStrings.aym() || mapping.GetFieldType() == ExportStrings.aca() || mapping.GetFieldType() == ExportStrings.ayk())
                                    {
                                        if (!string.IsNullOrEmpty(text))
                                        {
                                            // Normalized for the same five field types as in the
                                            // other two fillers.
                                            this.CurrentRow[key] = NameNormalizer.Normalize(text);
                                        }
                                        else
                                        {
                                            this.CurrentRow[key] = "";
                                        }
                                    }
                                    else if (!string.IsNullOrEmpty(text))
                                    {
                                        this.CurrentRow[key] = text;
                                    }
                                    else
                                    {
                                        this.CurrentRow[key] = "";
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.bqt(), ex.Message);
                }
            }
        }
    }
}
