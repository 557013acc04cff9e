/*
 * Reads OLE document property sets through DSOFile, and rewrites saved scan-filter clauses so that
 * named date-range tokens become concrete date conditions. BuildSummaryTable and
 * BuildCustomPropertyTable each set up a metadata DataTable schema from dtOriginal and fixed
 * property columns. Each then walks its session's filter clauses, resolving tokens with
 * GetDateRange, and stores the joined result in _fileScanFilter or _customFileScanFilter.
 * ReplaceDateTokens must run after BuildSummaryTable: it copies _fileScanFilter into
 * __OfficeMetaData and fills in one item's sharing and checked timestamps. Both builders write the
 * shared searchFilterParam flag, so whichever runs last decides its value. Failures are caught and
 * written to ErrorLog rather than thrown to the caller.
 */
using System;
using System.Data;
using System.Text;
using System.Globalization;
using System.Collections.ObjectModel;

using Pelvera.DocKIT;
using Pelvera.Windows.Parser;
using Pelvera.Windows.Application.Logging;

using Export.Data;
using Content;

#region - NameSpace -
namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        #region - OLE Summary Reader -
        /// <summary>
        /// Opens file s through a new OleDocumentAccessor and hands it back through ole, returning
        /// true only when the open succeeds and the object reports IsOleFile. The m argument is
        /// used only in the failure log entry, next to s and the exception message.
        /// </summary>
        private bool TryOpenOleFile(string s, string m, ref DSOFile._OleDocumentProperties ole)
        {
            bool foundErrors = false;
            try
            {
                // Because ole is passed by ref, the caller holds this new object even when the
                // Open call below throws.
                ole = new OleDocumentAccessor();
                ole.Open(s, true, DSOFile.dsoFileOpenOptions.dsoOptionDefault);
                // The result is the IsOleFile flag, so a file that opens but is not an OLE file
                // returns false and writes no log entry.
                foundErrors = ole.IsOleFile;
            }
            catch (Exception Ex)
            {
                // Any exception from construction or Open counts as failure; it is logged with
                // both strings passed in so the entry names the file.
                foundErrors = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.TryOpenOleFileError(), new object[]{s, m, Ex.Message});
            }
            return foundErrors;
        }
        /// <summary>
        /// Returns an opened DSOFile property object for path s, or null when opening or the
        /// version probe throws. The summary Version string is parsed into a local only when
        /// CanReadSummaryProperties confirms that the summary set can be reached.
        /// </summary>
        private DSOFile.OleDocumentPropertiesClass OpenDocumentProperties2(string s)
        {
            Double version = 0;
            DSOFile.OleDocumentPropertiesClass ole = null;
            try
            {
                ole = new DSOFile.OleDocumentPropertiesClass();
                // The second argument is DSOFile's read-only flag, so this open does not request
                // write access to the file.
                ole.Open(s, true, DSOFile.dsoFileOpenOptions.dsoOptionDefault);
                try
                {
                    // Probing first means a file without a readable summary set skips the Version
                    // read instead of throwing inside it; the probe logs its own failure.
                    if (CanReadSummaryProperties(ole))
                    {
                        String _ver = ole.SummaryProperties.Version;
                        if (_ver != null)
                        {
                            // TryParse never throws; a null-free but non-numeric version such as
                            // "abc" leaves version at 0.
                            Double.TryParse(_ver, out version);
                        }
                    }
                }
                catch (Exception Ex)
                {
                    // A failure while reading the version also yields null, so callers get the
                    // same result as for a failed open and need only check for null.
                    ole = null;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.OpenDocumentPropertiesError(), new object[]{ImportMessages.ReadVersionLabel(), s, Ex.Message});
                }
            }
            catch (Exception Ex)
            {
                // The outer catch covers a failed construction or Open; the log entry carries the
                // path and message but not the version label.
                ole = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.OpenDocumentPropertiesError(), new object[]{s, Ex.Message});
            }
            return ole;
        }
        /// <summary>
        /// Closes an opened DSOFile property object, doing nothing for null and logging rather than
        /// throwing if Close fails.
        /// </summary>
        private void CloseDocumentProperties(DSOFile._OleDocumentProperties ole)
        {
            try
            {
                if (ole != null)
                {
                    // Close(false) asks DSOFile not to save the property set first, which matches
                    // the read-only opens made in this region.
                    ole.Close(false);
                    ole = null;
                }
            }
            catch (Exception Ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.CloseDocumentPropertiesError(), Ex.Message);
            }
        }
        /// <summary>
        /// Tests whether the summary property set of an opened object can be reached, returning
        /// true only if reading it throws nothing. A null object returns false with no log entry.
        /// </summary>
        private bool CanReadSummaryProperties(DSOFile._OleDocumentProperties ole)
        {
            bool status = false;
            string _tempPath = String.Empty;
            try
            {
                if (ole != null)
                {
                    // The path is built before the property access so the log entry below can name
                    // the file; if Path or Name themselves throw, the entry carries an empty path.
                    _tempPath = String.Concat(ole.Path, ole.Name);
                    ((object)ole.SummaryProperties).ToString();
                    // Reached only when reading SummaryProperties and calling ToString on it did
                    // not throw; the string itself is discarded, the call serving only as a probe.
                    status = true;
                }
            }
            catch (Exception Ex)
            {
                // On any exception from the probe the method reports false and logs the file path,
                // so callers just skip summary reading for that file.
                status = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ReadSummaryPropertiesError(), new object[]{_tempPath, Ex.Message});
            }
            return status;
        }
        /// <summary>
        /// Same probe as CanReadSummaryProperties but against the custom property set, with its own
        /// log message; null returns false without logging.
        /// </summary>
        private bool CanReadCustomProperties(DSOFile._OleDocumentProperties ole)
        {
            bool status = false;
            string _tempPath = String.Empty;
            try
            {
                if (ole != null)
                {
                    // Captured before the probe for the same reason as in the summary probe: a
                    // failed access still yields a log entry that names the file.
                    _tempPath = String.Concat(ole.Path, ole.Name);
                    ((object)ole.CustomProperties).ToString();
                    status = true;
                }
            }
            catch (Exception Ex)
            {
                status = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ReadCustomPropertiesError(), new object[]{_tempPath, Ex.Message});
            }
            return status;
        }
        #endregion - OLE Summary Reader -

        #region - GetStartEndDate -
        /// <summary>
        /// Turns a DateRangeEnum value into an inclusive start and end date, both at midnight of
        /// local DateTime.Today. Only the cases handled below set values; any other enum value
        /// returns DateTime.MinValue for both dates. The single-day cases set only endDate.
        /// </summary>
        private void GetDateRange(DateRangeEnum dateRangeEnum, out DateTime startDate, out DateTime endDate)
        {
            DayOfWeek _dayOfWeek;
            // Both bounds start at MinValue so the out parameters hold a defined value when a
            // branch sets only one of them or an exception skips the assignment.
            DateTime _sDate = DateTime.MinValue;
            DateTime _eDate = DateTime.MinValue;
            // The current week runs from the most recent Sunday through today.
            if (dateRangeEnum == DateRangeEnum.WithinThisWeek)
            {
                DateTime today = DateTime.Today;
                _eDate = today.Date;
                _dayOfWeek = _eDate.DayOfWeek;
                try
                {
                    // The offset equals the weekday's distance from Sunday: on a Wednesday the
                    // start is three days back, on a Sunday it is today itself, so the range spans
                    // one to seven days.
                    switch (_dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            _sDate = _eDate;
                            break;
                        case DayOfWeek.Monday:
                            _sDate = _eDate.AddDays(-1.0);
                            break;
                        case DayOfWeek.Tuesday:
                            _sDate = _eDate.AddDays(-2.0);
                            break;
                        case DayOfWeek.Wednesday:
                            _sDate = _eDate.AddDays(-3.0);
                            break;
                        case DayOfWeek.Thursday:
                            _sDate = _eDate.AddDays(-4.0);
                            break;
                        case DayOfWeek.Friday:
                            _sDate = _eDate.AddDays(-5.0);
                            break;
                        case DayOfWeek.Saturday:
                            _sDate = _eDate.AddDays(-6.0);
                            break;
                        // DayOfWeek has only the seven values handled above, so this branch logs
                        // only for a value outside that set and leaves the start at MinValue.
                        default:
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ThisWeekRangeError(), ImportMessages.InvalidDayOfWeek());
                            break;
                    }
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ThisWeekRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    _eDate = DateTime.Today.Date;
                    // Stepping back Day - 1 days lands on the first of the month: on day 17 the
                    // start is 16 days back, day 1; on day 1 start and end are both today.
                    _sDate = _eDate.AddDays(-(_eDate.Day - 1));
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ThisMonthRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.WithinLastWeek)
            {
                // The previous full Sunday-to-Saturday week: _sDate first holds today only as the
                // base for finding the last Saturday.
                DateTime today = DateTime.Today;
                _sDate = today.Date;
                _dayOfWeek = _sDate.DayOfWeek;
                try
                {
                    // Each case steps back to the Saturday before the current week's Sunday:
                    // Sunday goes back 1 day, Monday 2, and Saturday a full 7, so today's own
                    // Saturday is never the end.
                    switch (_dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            _eDate = _sDate.AddDays(-1.0);
                            break;
                        case DayOfWeek.Monday:
                            _eDate = _sDate.AddDays(-2.0);
                            break;
                        case DayOfWeek.Tuesday:
                            _eDate = _sDate.AddDays(-3.0);
                            break;
                        case DayOfWeek.Wednesday:
                            _eDate = _sDate.AddDays(-4.0);
                            break;
                        case DayOfWeek.Thursday:
                            _eDate = _sDate.AddDays(-5.0);
                            break;
                        case DayOfWeek.Friday:
                            _eDate = _sDate.AddDays(-6.0);
                            break;
                        case DayOfWeek.Saturday:
                            _eDate = _sDate.AddDays(-7.0);
                            break;
                    }
                    // The start is six days before that Saturday, which is a Sunday, giving a
                    // seven-day week; on a Wednesday the end is 4 days back and the start 10 days
                    // back.
                    _sDate = _eDate.AddDays(-6.0);
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LastWeekRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    _sDate = DateTime.Today.Date;
                    // Subtracting the day number gives the previous month's last day: on day 15 of
                    // a 30-day-preceded month, stepping back 15 days gives day 30 of the prior
                    // month.
                    _eDate = _sDate.AddDays(-_sDate.Day);
                    // From that last day, stepping back Day - 1 reaches the prior month's first
                    // day: from day 30, 29 days back gives day 1.
                    _sDate = _eDate.AddDays(-(_eDate.Day - 1));
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LastMonthRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end is set; the start stays MinValue, and callers of this case use
                    // only toDate.
                    _eDate = DateTime.Today.Date;
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.TodayRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    // Yesterday at midnight, again in endDate only, with the start left at
                    // MinValue.
                    _eDate = DateTime.Today.Date.AddDays(-1.0);
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.YesterdayRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    _eDate = DateTime.Today.Date;
                    // A rolling seven days including today: today plus the six days before it.
                    _sDate = _eDate.AddDays(-6.0);
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LastOneWeekRangeError(), Ex.Message);
                }
            }
            else if (dateRangeEnum == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    _eDate = DateTime.Today.Date;
                    // A rolling fourteen days including today, since 13 days back plus today make
                    // 14 days.
                    _sDate = _eDate.AddDays(-13.0);
                }
                catch (Exception Ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.LastTwoWeeksRangeError(), Ex.Message);
                }
            }
            // Both outputs are assigned on every path, including unmatched enum values, which
            // return MinValue for both.
            startDate = _sDate;
            endDate = _eDate;
        }
        #endregion - GetStartEndDate -

        #region - BuildAdvDataTable -
        /// <summary>
        /// When the current session is enabled, rebuilds dtOfficeMetaData's schema and then
        /// rebuilds _fileScanFilter from the session's filter clauses. A disabled session leaves
        /// both untouched. Schema work and filter work have separate catches, so a failed filter
        /// build does not undo the table, but a failed schema step skips the filter build entirely.
        /// </summary>
        private void BuildSummaryTable()
        {
            bool isValid = false;
            try
            {
                // FormatSource.CurrentSession gates all the work; if it throws, the outer catch
                // logs a table error and nothing is rebuilt.
                isValid = FormatSource.CurrentSession.IsEnabled;
                if (isValid)
                {
                    // The table is replaced on every call, so columns from an earlier build never
                    // carry over.
                    dtOfficeMetaData = new DataTable();
                    if (dtOriginal != null)
                    {
                        // Clone copies dtOriginal's columns and constraints without its rows, so
                        // the new table starts empty.
                        dtOfficeMetaData = dtOriginal.Clone();
                        foreach (DataColumn dataColumn in dtOfficeMetaData.Columns)
                        {
                            // Each cloned column gets the suffix so these names stay apart from
                            // the property columns added below; a name that already ends with it
                            // gains it a second time.
                            dataColumn.ColumnName = String.Concat(dataColumn.ColumnName, ImportMessages.ColumnSuffix());
                        }
                    }
                    // The fixed property columns exist only when Method differs from the default;
                    // with the default method the table holds only the cloned columns, or none at
                    // all when dtOriginal is null.
                    if (Method != ImportMessages.DefaultMethod())
                    {
                        ReadOnlyCollection<String> advanceOptions = null;
                        // A column is added only if its name is not already present, so duplicate
                        // option names cannot cause an Add failure here.
                        if (advanceOptions != null && advanceOptions.Count > 0)
                        {
                            foreach (String adOption in advanceOptions)
                            {
                                if (!dtOfficeMetaData.Columns.Contains(adOption))
                                {
                                    dtOfficeMetaData.Columns.Add(new DataColumn(adOption, typeof(String)));
                                }
                            }
                        }

                        // Adds 40 typed columns in a fixed order. Adding a name that is already
                        // present throws a DuplicateNameException; the outer catch then logs it,
                        // the table stays partly built and the filter is not rebuilt.
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn01(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn02(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn03(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn04(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn05(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn06(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn07(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn08(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn09(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn10(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn11(), typeof(DateTime)));

                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn12(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn13(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn14(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn15(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn16(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn17(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn18(), typeof(String)));

                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn19(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn20(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn21(), typeof(int)));

                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn22(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn23(), typeof(DateTime)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn24(), typeof(DateTime)));

                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn25(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn26(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn27(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn28(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn29(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn30(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn31(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn32(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn33(), typeof(int)));

                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn34(), typeof(Boolean)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn35(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn36(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn37(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn38(), typeof(int)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn39(), typeof(String)));
                        dtOfficeMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn40(), typeof(int)));
                    }

                    // Filter rebuilding has its own catch, so a malformed clause leaves
                    // _fileScanFilter at its previous value while the schema built above remains.
                    try
                    {
                        SummaryPropertySource ieSearchScanFilter = FormatSource.CurrentSession;
                        SummaryPropertyAccessor qryScanFilter = ieSearchScanFilter.FileScanFilterClause;

                        StringBuilder _sb = new StringBuilder();
                        // Each returned clause is handled on its own and appended to _sb with a
                        // separator, so the output keeps the clause order of the session.
                        ReadOnlyCollection<String> searchFilter = qryScanFilter.GetFilterClause();
                    
                        // The flag starts true for this pass and is cleared below only by a clause
                        // on one of the listed date fields.
                        searchFilterParam = true;
                        int _shufInt = 1;
                        foreach (String filterClause in searchFilter)
                        {
                            // The field name is the text between the first start marker and the
                            // first end marker; if either is missing, IndexOf gives -1, Substring
                            // throws and the whole filter build stops in the catch below.
                            int startIndex = filterClause.IndexOf(ImportMessages.FieldStartMarker());
                            int endIndex = filterClause.IndexOf(ImportMessages.FieldEndMarker());
                            // The value is taken to start two characters past the end marker, so
                            // endPart is the length of everything after that point; for a
                            // 30-character clause with endIndex 10, the value starts at 12 and
                            // endPart is 18.
                            int endPart = filterClause.Length - (endIndex + 2);

                            // Trim strips surrounding whitespace so token comparisons and the
                            // range text below use the bare field name.
                            String fieldName = filterClause.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                            String fieldValue;
                            // A clause ending with the terminator has it cut off before
                            // comparison; the cut is counted in characters from the end of the
                            // whole clause.
                            if (filterClause.EndsWith(ImportMessages.ClauseTerminator()))
                            {
                                _shufInt = 1;
                                // The first cut drops one character: with endPart 18, the value is
                                // the 17 characters from index 12.
                                fieldValue = filterClause.Substring(endIndex + 2, endPart - 1).Trim();
                                while (fieldValue.EndsWith(ImportMessages.ClauseTerminator()))
                                {
                                    _shufInt++;
                                    // Each further pass drops one more character from the end of
                                    // the original clause, with endPart 18 giving 16, then 15
                                    // characters, until the trimmed value no longer ends with the
                                    // terminator.
                                    fieldValue = filterClause.Substring(endIndex + 2, endPart - _shufInt).Trim();
                                }
                            }
                            else
                            {
                                // Without a terminator the whole remainder after the value start
                                // is used, trimmed.
                                fieldValue = filterClause.Substring(endIndex + 2, endPart).Trim();
                            }

                            // Only an exact match of the whole trimmed value to a token triggers
                            // expansion; a token embedded in a longer value is passed through
                            // unchanged by the final else branch.
                            if (fieldValue == ImportMessages.WithinThisWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.WithinThisWeek, out fromDate, out toDate);
                                // The range text puts the start date, the field name and the end
                                // date together, so the second bound is tied to the same field as
                                // the first. ToShortDateString formats both dates in the current
                                // culture.
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                // String.Replace swaps every occurrence of the token in the full
                                // clause, not only the value part, and keeps the surrounding
                                // clause text.
                                String strToReplace = filterClause.Replace(ImportMessages.WithinThisWeekToken(), replaceValue);
                                // The separator follows every clause, including the last; the
                                // final Trim removes it only if it is whitespace.
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinThisMonthToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                // Month-to-date: from the first of the month through today, built
                                // in the same range layout as the weekly tokens.
                                GetDateRange(DateRangeEnum.WithinThisMonth, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinThisMonthToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinLastWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                // The previous Sunday-to-Saturday week, as computed by
                                // GetDateRange.
                                GetDateRange(DateRangeEnum.WithinLastWeek, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinLastWeekToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinLastMonthToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                // The whole previous calendar month, from its first to its last
                                // day.
                                GetDateRange(DateRangeEnum.WithinLastMonth, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinLastMonthToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.ChangedOnTodayToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.ChangedOnToday, out fromDate, out toDate);
                                // Single-day tokens use only toDate, since GetDateRange leaves the
                                // start at MinValue for these cases; the field name is not
                                // repeated here.
                                String replaceValue = String.Concat(ImportMessages.SingleDatePrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix());
                                String strToReplace = filterClause.Replace(ImportMessages.ChangedOnTodayToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.ChangedOnYesterdayToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out fromDate, out toDate);
                                // Same single-date layout as the today token, with yesterday's
                                // date.
                                String replaceValue = String.Concat(ImportMessages.SingleDatePrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix());
                                String strToReplace = filterClause.Replace(ImportMessages.ChangedOnYesterdayToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.LastOneWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.LastOneWeek, out fromDate, out toDate);
                                // Rolling seven days ending today, in the two-date range layout.
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.LastOneWeekToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.LastTwoWeeksToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.LastTwoWeek, out fromDate, out toDate);
                                // Rolling fourteen days ending today, in the two-date range
                                // layout.
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.LastTwoWeeksToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else
                            {
                                // Clauses whose value matches no token are copied unchanged, so
                                // ordinary conditions pass through as given.
                                _sb.Append(String.Concat(filterClause, ImportMessages.ClauseSeparator()));
                            }
                            // Recomputed the same way as fieldName above, so it holds the same
                            // trimmed text between the markers.
                            String filterName = filterClause.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();
                            // The suffix test ignores case, but the equality tests inside it are
                            // exact, so only names matching those column names character for
                            // character clear the flag.
                            if (filterName.EndsWith(ImportMessages.DateFieldSuffix(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (filterName == ImportMessages.PropertyColumn14() || filterName == ImportMessages.PropertyColumn16() || filterName == ImportMessages.PropertyColumn17() ||
                                    filterName == ImportMessages.PropertyColumn42())
                                {
                                    // A filter on any of the four listed columns marks
                                    // searchFilterParam false for the rest of this pass; later
                                    // clauses cannot set it back.
                                    searchFilterParam = false;
                                }
                            }
                        }
                        // With the default method the flag always ends true, whatever clauses were
                        // seen.
                        searchFilterParam = searchFilterParam || Method == ImportMessages.DefaultMethod();
                        // The joined clauses are stored trimmed; an empty clause list leaves an
                        // empty string here, which ReplaceDateTokens then copies.
                        _fileScanFilter = _sb.ToString().Trim();
                    }
                    catch (Exception Ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.BuildFilterError(), Ex.Message);
                    }
                }
            }
            catch (Exception Ex)
            {
                // Reached for a session lookup failure or a schema error, such as a duplicate
                // column name; the filter string is not rebuilt in that case.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.BuildTableError(), Ex.Message);
            }
        }
        #endregion - BuildAdvDataTable -

        #region - BuildDataTable -
        /// <summary>
        /// Same two-phase build as BuildSummaryTable, but for dtSpDocHandlerMetaData and the custom
        /// session. It adds six fixed columns instead of 40 and writes _customFileScanFilter. It
        /// also writes the same searchFilterParam flag, so calling it after BuildSummaryTable
        /// replaces that method's result.
        /// </summary>
        private void BuildCustomPropertyTable()
        {
            bool isValid = false;
            try
            {
                isValid = FormatSource.CurrentSession.IsEnabled;
                if (isValid)
                {
                    // The table is replaced on every call, so an earlier schema never carries
                    // over.
                    dtSpDocHandlerMetaData = new DataTable();
                    if (dtOriginal != null)
                    {
                        // Schema only: Clone brings dtOriginal's columns without rows, and every
                        // cloned name then gets the suffix.
                        dtSpDocHandlerMetaData = dtOriginal.Clone();
                        foreach (DataColumn dataColumn in dtSpDocHandlerMetaData.Columns)
                        {
                            dataColumn.ColumnName = String.Concat(dataColumn.ColumnName, ImportMessages.ColumnSuffix());
                        }
                    }

                    // As in the summary table, the fixed columns are added only when Method is not
                    // the default.
                    if (Method != ImportMessages.DefaultMethod())
                    {
                        ReadOnlyCollection<String> advanceOptionFields = null;
                        if (advanceOptionFields != null && advanceOptionFields.Count > 0)
                        {
                            foreach (String adOption in advanceOptionFields)
                            {
                                if (!dtSpDocHandlerMetaData.Columns.Contains(adOption))
                                {
                                    dtSpDocHandlerMetaData.Columns.Add(new DataColumn(adOption, typeof(String)));
                                }
                            }
                        }

                        // Five DateTime columns shared with the summary table plus one string
                        // column. A name clash with a cloned column throws, and the outer catch
                        // logs it and skips the filter build.
                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn09(), typeof(DateTime)));
                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn10(), typeof(DateTime)));
                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn11(), typeof(DateTime)));

                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn12(), typeof(DateTime)));
                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn13(), typeof(DateTime)));

                        dtSpDocHandlerMetaData.Columns.Add(new DataColumn(ImportMessages.PropertyColumn41(), typeof(String)));
                    }

                    // Separate catch so a malformed custom clause leaves _customFileScanFilter at
                    // its earlier value but keeps the new schema.
                    try
                    {
                        // Clauses come from CustomSession, not CurrentSession, so the two filters
                        // can differ though they are parsed identically.
                        CustomPropertySource ieSearchScanFilter = FormatSource.CustomSession;
                        CustomPropertyAccessor qryScanFilter = ieSearchScanFilter.FileScanFilterClause;

                        StringBuilder _sb = new StringBuilder();
                        ReadOnlyCollection<String> searchFilter = qryScanFilter.GetFilterClause();

                        // Reset to true for this pass, overwriting whatever BuildSummaryTable left
                        // in the shared flag.
                        searchFilterParam = true;
                        int _shufInt = 1;
                        foreach (String filterClause in searchFilter)
                        {
                            int startIndex = filterClause.IndexOf(ImportMessages.FieldStartMarker());
                            int endIndex = filterClause.IndexOf(ImportMessages.FieldEndMarker());
                            // Same layout assumption as the summary parser: the value starts two
                            // characters past the end marker, and a missing marker makes Substring
                            // throw into the catch below.
                            int endPart = filterClause.Length - (endIndex + 2);

                            String fieldName = filterClause.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                            String fieldValue;
                            if (filterClause.EndsWith(ImportMessages.ClauseTerminator()))
                            {
                                _shufInt = 1;
                                // Terminator trimming works as in the summary parser, dropping one
                                // character per pass from the end of the clause until the trimmed
                                // value no longer ends with the terminator.
                                fieldValue = filterClause.Substring(endIndex + 2, endPart - 1).Trim();
                                while (fieldValue.EndsWith(ImportMessages.ClauseTerminator()))
                                {
                                    _shufInt++;
                                    fieldValue = filterClause.Substring(endIndex + 2, endPart - _shufInt).Trim();
                                }
                            }
                            else
                            {
                                fieldValue = filterClause.Substring(endIndex + 2, endPart).Trim();
                            }

                            // Token matching is on the whole trimmed value, and each match is
                            // expanded into the same date layouts used for the summary filter.
                            if (fieldValue == ImportMessages.WithinThisWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.WithinThisWeek, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinThisWeekToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinThisMonthToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.WithinThisMonth, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinThisMonthToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinLastWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.WithinLastWeek, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinLastWeekToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.WithinLastMonthToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.WithinLastMonth, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.WithinLastMonthToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.ChangedOnTodayToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.ChangedOnToday, out fromDate, out toDate);
                                String replaceValue = String.Concat(ImportMessages.SingleDatePrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix());
                                String strToReplace = filterClause.Replace(ImportMessages.ChangedOnTodayToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.ChangedOnYesterdayToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out fromDate, out toDate);
                                String replaceValue = String.Concat(ImportMessages.SingleDatePrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix());
                                String strToReplace = filterClause.Replace(ImportMessages.ChangedOnYesterdayToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.LastOneWeekToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.LastOneWeek, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.LastOneWeekToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else if (fieldValue == ImportMessages.LastTwoWeeksToken())
                            {
                                DateTime fromDate;
                                DateTime toDate;

                                GetDateRange(DateRangeEnum.LastTwoWeek, out fromDate, out toDate);
                                String replaceValue = String.Concat(new String[]{ImportMessages.RangeStartPrefix(), fromDate.ToShortDateString(), ImportMessages.RangeMiddle(), fieldName, ImportMessages.RangeEndPrefix(), toDate.ToShortDateString(), ImportMessages.RangeSuffix()});
                                String strToReplace = filterClause.Replace(ImportMessages.LastTwoWeeksToken(), replaceValue);
                                _sb.Append(String.Concat(strToReplace, ImportMessages.ClauseSeparator()));
                            }
                            else
                            {
                                // Non-token values are appended unchanged with the separator.
                                _sb.Append(String.Concat(filterClause, ImportMessages.ClauseSeparator()));
                            }

                            String _fn = filterClause.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();
                            if (_fn.EndsWith(ImportMessages.DateFieldSuffix(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // This list checks three columns, one fewer than the summary
                                // parser, so a clause on PropertyColumn42 leaves the flag set
                                // here.
                                if (_fn == ImportMessages.PropertyColumn14() || _fn == ImportMessages.PropertyColumn16() || _fn == ImportMessages.PropertyColumn17())
                                {
                                    searchFilterParam = false;
                                }
                            }
                        }
                        // The default method forces the flag true, as in the summary build.
                        searchFilterParam = searchFilterParam || Method == ImportMessages.DefaultMethod();
                        // The trimmed result feeds the custom-property filtering path; nothing in
                        // this method reads it back.
                        _customFileScanFilter = _sb.ToString().Trim();
                    }
                    catch (Exception Ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.BuildFilterError(), Ex.Message);
                    }
                }
            }
            catch (Exception Ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.BuildTableError(), Ex.Message);
            }
        }
        #endregion - BuildDataTable -

        #region - RetrieveItemsProps -
        /// <summary>
        /// Produces __OfficeMetaData for one content item: a copy of _fileScanFilter with any of
        /// four timestamp tokens replaced by that item's values. It clears dtOfficeMetaData's rows
        /// first and sets exToHandler when at least one token is found. BuildSummaryTable must have
        /// set _fileScanFilter before this runs.
        /// </summary>
        private void ReplaceDateTokens(ContentFile itemHandler, String url)
        {
            // Both locals are overwritten before use in every branch that reads them; the
            // DateTime.Now starting values never reach the output.
            DateTime sharedILMC = DateTime.Now;
            DateTime sharedIVMC = DateTime.Now;
            ContentFile _itemHandler = itemHandler;
            String _url = url;

            try
            {
                // Reset per item, so the flag reflects only tokens present in this item's filter
                // copy.
                exToHandler = false;
                if (dtOfficeMetaData != null)
                {
                    // Rows are dropped but the schema from BuildSummaryTable stays, ready for this
                    // item's values.
                    dtOfficeMetaData.Rows.Clear();
                }
                // Each call starts again from the stored filter, so replacements made for a
                // previous item never leak into this one. A null _fileScanFilter throws here, the
                // catch logs it, and __OfficeMetaData keeps its previous value.
                __OfficeMetaData = _fileScanFilter.ToString();
                // Tokens are checked with Contains and replaced with String.Replace, so every
                // occurrence of a token gets the same value.
                if (__OfficeMetaData.Contains(ImportMessages.SharingEndToken()))
                {
                    exToHandler = true;
                    if (_itemHandler.oleSharedByHandler())
                    {
                        // The handler's end time is turned into text and parsed back with the
                        // invariant culture; with AssumeUniversal and AdjustToUniversal, text
                        // without a zone counts as UTC and the result stays UTC.
                        if (!DateTime.TryParse(_itemHandler.getSharingEndTime().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out sharedIVMC))
                        {
                            // An unparsable value falls back to the current UTC time and is logged
                            // with the item's unique id, so the filter still gets a usable date.
                            sharedIVMC = DateTime.UtcNow;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ReplaceDateTokensError(), new object[]{ImportMessages.SharingEndLabel(), _itemHandler.GetUniqueId()});
                        }
                        // The value is moved one second later before formatting, so 10:00:00 is
                        // written as 10:00:01; the MinValue case below is not shifted.
                        sharedIVMC = sharedIVMC.AddSeconds(1.0);
                    }
                    else
                    {
                        // Items not shared by the handler get MinValue, formatted the same way as
                        // a real time.
                        sharedIVMC = DateTime.MinValue;
                    }
                    // The end value is wrapped in the end-date prefix and date suffix and
                    // formatted with the shared DateTimeFormat pattern.
                    __OfficeMetaData = __OfficeMetaData.Replace(ImportMessages.SharingEndToken(), String.Concat(ImportMessages.EndDatePrefix(), sharedIVMC.ToString(ImportMessages.DateTimeFormat()), ImportMessages.DateSuffix()));
                }

                if (__OfficeMetaData.Contains(ImportMessages.CheckedEndToken()))
                {
                    exToHandler = true;
                    // The item's status is reset only when the checked-end token is present; the
                    // other three tokens never reset it.
                    _itemHandler.ResetStatus();
                    String _rCheckedVMC;
                    if (_itemHandler.oleSharedByHandler())
                    {
                        // Rows.Find looks up by primary key, so _dtSharedTimes needs a two-column
                        // key of unique id and url in that order; without one Find throws and the
                        // catch logs it, leaving later tokens unreplaced.
                        DataRow foundRow = _dtSharedTimes.Rows.Find(new object[]{_itemHandler.GetUniqueId(), _url});
                        if (foundRow != null)
                        {
                            // Column index 1 is written with the value's own ToString, not the
                            // DateTimeFormat pattern used for the sharing tokens, so its text
                            // follows the current culture.
                            _rCheckedVMC = foundRow[1].ToString();
                        }
                        else
                        {
                            // With no matching row the value is MinValue, turned to text in the
                            // current culture, the same text used for unshared items.
                            DateTime missingValue = DateTime.MinValue;
                            _rCheckedVMC = missingValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime notSharedValue = DateTime.MinValue;
                        _rCheckedVMC = notSharedValue.ToString();
                    }
                    // The checked-end value uses the end-date prefix, like the sharing-end token.
                    __OfficeMetaData = __OfficeMetaData.Replace(ImportMessages.CheckedEndToken(), String.Concat(ImportMessages.EndDatePrefix(), _rCheckedVMC, ImportMessages.DateSuffix()));
                }

                if (__OfficeMetaData.Contains(ImportMessages.SharingStartToken()))
                {
                    // Handled the same way as the sharing-end token, but reading the in-sharing
                    // time and using the start-date prefix.
                    exToHandler = true;
                    if (_itemHandler.oleSharedByHandler())
                    {
                        if (!DateTime.TryParse(_itemHandler.getInSharingTime().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out sharedILMC))
                        {
                            // On a parse failure the current UTC time is used and the entry is
                            // logged with the sharing-start label and the item's id.
                            sharedILMC = DateTime.UtcNow;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ReplaceDateTokensError(), new object[]{ImportMessages.SharingStartLabel(), _itemHandler.GetUniqueId()});
                        }
                        // The same one-second shift as the end time, applied only to shared items.
                        sharedILMC = sharedILMC.AddSeconds(1.0);
                    }
                    else
                    {
                        sharedILMC = DateTime.MinValue;
                    }
                    // Formatted with the shared DateTimeFormat pattern, so start and end sharing
                    // values have the same text layout.
                    __OfficeMetaData = __OfficeMetaData.Replace(ImportMessages.SharingStartToken(), String.Concat(ImportMessages.StartDatePrefix(), sharedILMC.ToString(ImportMessages.DateTimeFormat()), ImportMessages.DateSuffix()));
                }

                if (__OfficeMetaData.Contains(ImportMessages.CheckedStartToken()))
                {
                    // The checked-start lookup mirrors the checked-end one but does not reset the
                    // item's status.
                    exToHandler = true;
                    String checkedStartValue;
                    if (_itemHandler.oleSharedByHandler())
                    {
                        DataRow sharedRow = _dtSharedTimes.Rows.Find(new object[]{_itemHandler.GetUniqueId(), _url});
                        if (sharedRow != null)
                        {
                            // Reads the same column index 1 as the checked-end lookup, so when
                            // both tokens appear they receive the same text.
                            checkedStartValue = sharedRow[1].ToString();
                        }
                        else
                        {
                            DateTime missingValue = DateTime.MinValue;
                            checkedStartValue = missingValue.ToString();
                        }
                    }
                    else
                    {
                        DateTime notSharedValue = DateTime.MinValue;
                        checkedStartValue = notSharedValue.ToString();
                    }
                    // The start-date prefix is used here; the value text is the raw row value or
                    // MinValue as built above.
                    __OfficeMetaData = __OfficeMetaData.Replace(ImportMessages.CheckedStartToken(), String.Concat(ImportMessages.StartDatePrefix(), checkedStartValue, ImportMessages.DateSuffix()));
                }
            }
            catch (Exception Ex)
            {
                // Any failure stops the remaining replacements, so __OfficeMetaData may keep some
                // tokens unreplaced while exToHandler already reflects those found before the
                // error.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogSource(), ImportMessages.ReplaceDateTokensError(), Ex.Message);
            }
        }
        #endregion - RetrieveItemsProps -
    }
}
#endregion - NameSpace -
