/*
 * Prepares the per-item metadata written to SharePoint during an export. It builds the metadata
 * column text for a document, resolves created and modified dates for files, folders and
 * discussion boards, and turns created-by and modified-by users into identities on the destination
 * site. The methods return little and instead write into shared instance fields: the New*Date
 * fields, the *ForTree fields, the user-value fields and the alias fields. Callers must therefore
 * set metadataRow, _fileDetails and the activity settings in _activityRealValues before calling.
 * Problems are not thrown; they are appended to _metaResultLogContent and raise
 * _metadatafileHasdatetimeError, and some user failures also set _hasExceptionOccured when the
 * fail-safe option is Halt. SetMetadataColumns changes the file service's date format and user ID
 * query type only for its own run and restores them in its finally block.
 */
using System;
using System.Text;
using System.IO;
using System.Globalization;
using System.Threading;
using Pelvera.XPlica.Exceptions;
using Pelvera.Office.SharePoint.Services;
using Pelvera.Office.SharePoint.Remoting.ObtainAuthenticationTokenMan;
using Pelvera.Office.SharePoint.Remoting.ServiceManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Services.V2010;
using Pelvera.XPlica.Lookup.SP10;
using WebReference = Pelvera.XPlica.Exporting.Model.Services.Web;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase
    {
        #region Metadata Setting Private Methods

        /// <summary>
        /// Returns the text that FilterColumnValueAndLogError builds for each source column that
        /// has a SharePoint value, or an empty string when nothing was appended or an exception was
        /// caught. bMetadataHasErrors reports whether any column failed. It starts as false and can
        /// only be raised inside FilterColumnValueAndLogError, which receives it by ref. Callers
        /// must treat an empty result as "nothing to set" and read the flag separately, because a
        /// failure can still leave the text empty.
        /// </summary>
        private string SetMetadataColumns(XPlicaResponse sSite, out bool bMetadataHasErrors)
        {
            // Collects the output of every filtered column; FilterColumnValueAndLogError appends
            // to this builder directly rather than returning text.
            StringBuilder sb = new StringBuilder();
            // The out parameter has to be assigned before the try, because the catch path falls
            // through to the final return and C# requires an out value on every exit.
            bMetadataHasErrors = false;
            try
            {
                // Columns are processed when SharePoint columns are not hidden, or when source
                // library columns are configured at all. When export is Hide and the column map is
                // empty, the loop is skipped and the method returns an empty string, though the
                // finally block still resets the service settings.
                if (_activityRealValues.Metadata.ExportSharePointColumns != ExportSharePointColumnsType.Hide || _activityRealValues.SourceLibraryMetadataColumns.Count > 0)
                {
                    //Reflect sharepoint date format. 
                    CultureInfo c = new CultureInfo(_sharePointSite.RegionalSettings.LocaleId.Value, false);
                    // Dates are written in the destination site's own regional format, so
                    // SharePoint reads them the way it displays them. The pattern is the locale's
                    // short date pattern, a space, and its long time pattern; for the en-US locale
                    // that gives "M/d/yyyy h:mm:ss tt". Passing false when the CultureInfo is
                    // created ignores user overrides on this machine, so the result depends only
                    // on the site's locale ID.
                    _sharePointFileService[_destinationSite].OverrideDateTimeFormat(c.DateTimeFormat.ShortDatePattern + " " + c.DateTimeFormat.LongTimePattern);
                    // While SharePoint column values are set, user values are looked up by name.
                    // The finally block switches back to the query type the metadata file lookup
                    // uses, so later calls that take users from the metadata file are not
                    // affected.
                    _sharePointFileService[_destinationSite].SetDefaultMetadataUserIdQueryType
                        (Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Name);
                    // The loop walks the configured source columns. A column contributes to the
                    // output only if SharePoint reported a value for its internal name in
                    // _sharepointColumnsWithValue.
                    foreach (SourceLibraryMetadataColumn key in _activityRealValues.SourceLibraryMetadataColumns.Keys)
                    {
                        // This first entry supplies the internal name used in the match below.
                        // When the match succeeds, it is replaced by the entry that carries the
                        // real value.
                        LibraryMetadataColumn columnMetadata = _activityRealValues.SourceLibraryMetadataColumns[key];
                        // A column is skipped silently when the key is null, when no value map
                        // exists, or when its internal name is missing from the map. Skipped
                        // columns add nothing to the output and raise no error.
                        if (key != null && _sharepointColumnsWithValue != null && _sharepointColumnsWithValue.ContainsKey(columnMetadata.InternalName))
                        {
                            // From here on, columnMetadata is the entry from
                            // _sharepointColumnsWithValue, so ColumnValue holds the value read
                            // from SharePoint. The cast assumes the map stores
                            // LibraryMetadataColumn objects; any other type throws and lands in
                            // the catch.
                            columnMetadata = (LibraryMetadataColumn)_sharepointColumnsWithValue[columnMetadata.InternalName];
                            // All three strings start empty. If ColumnValue is null, the filter
                            // call below still runs, but with empty strings for the value, the
                            // converted value and the user IDs.
                            string _setMetadata = string.Empty;
                            string _returnUserIds = string.Empty;
                            string _metadataValue = string.Empty;

                            if (columnMetadata.ColumnValue != null)
                            {
                                // The raw value is first turned into text. For user columns it is
                                // then adjusted by the column key, and finally converted into the
                                // form sent to the destination.
                                _metadataValue = columnMetadata.ColumnValue.ToString();
                                _metadataValue = key.FormatAUserColumnValueBeforeUpdate(_metadataValue);
                                // ConvertMetadataValue returns the value to set and, through the
                                // out parameter, any resolved user IDs.
                                // AssignMetadataFrom.SharePoint tells it the value came from the
                                // SharePoint source rather than from the metadata file.
                                _setMetadata = ConvertMetadataValue(sSite, key, _metadataValue, out _returnUserIds, TaskRunnerCore.AssignMetadataFrom.SharePoint);
                            }
                            // No filtering or logging is done for a SharePoint12 destination, or
                            // for the built-in FileSize field. Those columns therefore never add
                            // text to the result or raise the error flag.
                            if (this._destinationSite != DestinationSPSite.SharePoint12 && key.InternalName != Pelvera.XPlica.Exporting.SPBuiltInFields.FileSize)
                            {
                                // Appends the column's output to sb and may set bMetadataHasErrors
                                // through ref. The flag, once true, is never reset here.
                                FilterColumnValueAndLogError(key, _metadataValue, _returnUserIds, _setMetadata, sb, ref bMetadataHasErrors);
                            }
                        }
                    }
                }
                // Both branches give an empty string when nothing was appended. A non-empty result
                // is exactly the text the filter calls added, in column order.
                if (sb.Length > 0)
                {
                    return sb.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (Exception exp)
            {
                // Any exception, including a bad locale ID or a failed cast, is only written to
                // the central log with its message. Execution then leaves the try, runs finally
                // and returns the empty string at the end, with bMetadataHasErrors as it stood
                // when the exception was thrown.
                WriteCentralLog.GetInstance().WriteToLog(Constants.ActionStrings.ExportMode, Constants.ActionStrings.Executing, exp.Message);
            }
            finally
            {
                // Runs on every exit, including the returns inside try. It restores the date
                // format to the lookup's DateFormat, a space and its TimeFormat, which is the
                // format the metadata-file date parsing in this file expects. Without it, the
                // SharePoint locale format would remain in effect for later items.
                _sharePointFileService[_destinationSite].OverrideDateTimeFormat(_activityRealValues.Lookup.DateFormat + " " + _activityRealValues.Lookup.TimeFormat);
                // Restores the user ID query type that the metadata file lookup uses. This undoes
                // the switch to Name made above, even when an exception occurred.
                _sharePointFileService[_destinationSite].SetDefaultMetadataUserIdQueryType(_activityRealValues.Lookup.MetadataUserIDQueryType);
            }
            return string.Empty;
        }

        /// <summary>
        /// This method is used to set file created date and modified date as exact date that is present in the metadata file
        /// </summary>
        private void SetFileDateTimeFromMetadata(ResultValues oDestinationDocument)
        {
            string error = "";
            // true asks for the checks that apply to file dates. Any non-empty text means the
            // metadata configuration is invalid; the whole date block is then skipped, and the
            // text is logged in the else branch.
            error = CheckIfDateIsValidInMetadataFile(true);
            if (error == "")
            {
                // Created and modified dates are handled independently. When import of the created
                // date is off, NewFileCreatedDate keeps whatever value it already had.
                if (_activityRealValues.Metadata.ImportFileCreatedDate)
                {
                    string MetadataFileDateTime = "";
                    string sError = "";
                    switch (_activityRealValues.Metadata.FileCreatedDateOptions)
                    {
                        // With no update option, the created date is reset to DateTime.MinValue.
                        // Every path that takes no usable date ends on this same value.
                        case SystemDateUpdateOptions.None:
                            NewFileCreatedDate = DateTime.MinValue;
                            break;
                        // This case does not read or assign NewFileCreatedDate. It copies the
                        // value the field already holds into the tree field, so the caller must
                        // have set it from the SharePoint column first.
                        case SystemDateUpdateOptions.SharePointColumn:
                            _fileCreatedDateForTree = NewFileCreatedDate;
                            break;
                        // The date is reset before anything is read. A null metadataRow or a
                        // failed parse then leaves MinValue, rather than the date from the
                        // previous item.
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            NewFileCreatedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // The cell is read from the column whose name the settings store
                                // in FileCreatedDate. ToString is applied to the raw cell value.
                                MetadataFileDateTime = metadataRow[_activityRealValues.Metadata.FileCreatedDate].ToString();
                                // The expected format is the lookup date format and time format
                                // joined by Constants.Spaces, and it is trimmed before use. For
                                // example, DateFormat "dd/MM/yyyy" and TimeFormat "HH:mm" with a
                                // single-space separator give "dd/MM/yyyy HH:mm".
                                string lookupfileDateTimeFormat = _activityRealValues.Lookup.DateFormat + Constants.Spaces + _activityRealValues.Lookup.TimeFormat;
                                try
                                {
                                    // If both lookup formats are empty, so that the trimmed format
                                    // is empty, the value is parsed loosely with the current
                                    // culture. Otherwise it must match the format exactly. The
                                    // current thread's date/time names and separators apply in
                                    // both cases.
                                    if (lookupfileDateTimeFormat.Trim() == "")
                                        NewFileCreatedDate = DateTime.Parse(MetadataFileDateTime);
                                    else
                                        NewFileCreatedDate = DateTime.ParseExact(MetadataFileDateTime, lookupfileDateTimeFormat.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning names the settings' column for the created date,
                                    // includes the parser's message, and after a line break shows
                                    // the raw cell text. This makes the bad value visible in the
                                    // result log.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FileCreatedDate + Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat + MetadataFileDateTime;
                                    // A parse failure gives MinValue, just as a missing row does,
                                    // so callers see a single "no date" value for both cases.
                                    NewFileCreatedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The error flag is OR-ed with "log not empty", so it stays
                                    // true once set and also reflects warnings logged earlier for
                                    // this item.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }

                // The modified date follows the same three-way choice as the created date, but
                // uses the FileModified settings and the NewFileLastModifiedDate field.
                if (_activityRealValues.Metadata.ImportFileModifiedDate)
                {
                    string dateTimeStringFormat = "";
                    string sError = "";

                    switch (_activityRealValues.Metadata.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            NewFileLastModifiedDate = DateTime.MinValue;
                            break;
                        // As with the created date, the existing NewFileLastModifiedDate value is
                        // only copied to the tree field; this case does not assign it.
                        case SystemDateUpdateOptions.SharePointColumn:
                            _fileModifiedDateForTree = NewFileLastModifiedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset before reading, so an absent row or a parse failure leaves
                            // MinValue.
                            NewFileLastModifiedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // Despite its name, dateTimeStringFormat holds the raw cell value
                                // from the modified-date column. The format string is held in
                                // metadataFileDate.
                                dateTimeStringFormat = metadataRow[_activityRealValues.Metadata.FileModifiedDate].ToString();
                                // The format is built from the same lookup date format, separator
                                // and time format as the created date. Both dates must therefore
                                // use one layout in the metadata file.
                                string metadataFileDate = string.Concat(_activityRealValues.Lookup.DateFormat, Constants.Spaces, _activityRealValues.Lookup.TimeFormat);

                                try
                                {
                                    // An empty trimmed format switches to loose DateTime.Parse;
                                    // otherwise an exact match against the combined format is
                                    // required.
                                    if (metadataFileDate.Trim() == "")
                                        NewFileLastModifiedDate = DateTime.Parse(dateTimeStringFormat);
                                    else
                                        NewFileLastModifiedDate = DateTime.ParseExact(dateTimeStringFormat, metadataFileDate.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning has the same layout as the created-date warning,
                                    // naming the settings' FileModifiedDate column and the raw
                                    // value.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FileModifiedDate +
                                             Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat +
                                             dateTimeStringFormat;
                                    // A failed parse gives the MinValue result.
                                    NewFileLastModifiedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The flag is sticky and also set by any earlier log content.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }
            }
            else
            {
                // On failed validation, no date fields change. The validation text is logged and
                // the error flag is raised, since the log is now non-empty whenever the text was.
                _metaResultLogContent = AppendLog(_metaResultLogContent, error);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }
        }

        /// <summary>
        /// This method is used to set new folder created date and modified date as exact date that is present in the metadata file
        /// </summary>
        private void SetFolderDateTimeFromMetadata(FolderDetails parentFolder, FolderDetails _folderDetails)
        {
            string error = "";

            // false requests the non-file validation; folders and discussion boards use this same
            // call.
            error = CheckIfDateIsValidInMetadataFile(false);

            if (error == "")
            {
                // These two strings are shared by the created and modified blocks below. Each
                // catch assigns sError in full, so no text carries over between them.
                string MetadataFileDateTime = "";
                string sError = "";


                // The created date is handled only when folder created-date import is enabled;
                // otherwise NewFolderCreatedDate is left unchanged.
                if (_activityRealValues.Metadata.ImportFolderCreatedDate)
                {

                    switch (_activityRealValues.Metadata.FolderCreatedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means the "no date" value, MinValue.
                            NewFolderCreatedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // Unlike the file methods, this case reads the date directly from the
                            // _folderDetails argument. It then mirrors the same value into the
                            // tree field.
                            NewFolderCreatedDate = _folderDetails.CreatedTime;
                            _folderCreatedDateForTree = NewFolderCreatedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset first, so a null row or a parse failure leaves MinValue.
                            NewFolderCreatedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // The raw cell comes from the column named by the
                                // FolderCreatedDate setting.
                                MetadataFileDateTime = metadataRow[_activityRealValues.Metadata.FolderCreatedDate].ToString();
                                //Get Parsed (Acception) File Format
                                //Convert the String in Accepting format as DateTime object and 
                                string lookupfileDateTimeFormat = _activityRealValues.Lookup.DateFormat + Constants.Spaces + _activityRealValues.Lookup.TimeFormat;
                                try
                                {
                                    // An empty trimmed format means loose parsing with the current
                                    // culture; otherwise ParseExact must match the lookup layout
                                    // exactly.
                                    if (lookupfileDateTimeFormat.Trim() == "")
                                        NewFolderCreatedDate = DateTime.Parse(MetadataFileDateTime);
                                    else
                                        NewFolderCreatedDate = DateTime.ParseExact(MetadataFileDateTime, lookupfileDateTimeFormat.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning names the FolderCreatedDate setting's column and
                                    // shows the raw cell text after the parser's message.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FolderCreatedDate + Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat + MetadataFileDateTime;
                                    // A failure gives MinValue for the folder created date.
                                    NewFolderCreatedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The flag is sticky and true whenever the accumulated log has
                                    // content.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }

                // The modified date is evaluated independently of the created date.
                if (_activityRealValues.Metadata.ImportFolderModifiedDate)
                {
                    string dateTimeStringFormat = "";

                    switch (_activityRealValues.Metadata.FolderModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means MinValue.
                            NewFolderLastModifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // The folder modified date is taken from DateModified on the folder
                            // details.
                            NewFolderLastModifiedDate = _folderDetails.DateModified;
                            // The same modified date is kept for the tree.
                            _folderModifiedDateForTree = NewFolderLastModifiedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset first for the missing-row and failure paths.
                            NewFolderLastModifiedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // dateTimeStringFormat holds the cell value read from the
                                // FolderModifiedDate column.
                                dateTimeStringFormat = metadataRow[_activityRealValues.Metadata.FolderModifiedDate].ToString();
                                // The combined lookup format, identical to the one used for the
                                // folder created date.
                                string metadataFileDate = string.Concat(_activityRealValues.Lookup.DateFormat, Constants.Spaces, _activityRealValues.Lookup.TimeFormat);

                                try
                                {
                                    // Empty format means loose parse; otherwise an exact parse.
                                    if (metadataFileDate.Trim() == "")
                                        NewFolderLastModifiedDate = DateTime.Parse(dateTimeStringFormat);
                                    else
                                        NewFolderLastModifiedDate = DateTime.ParseExact(dateTimeStringFormat, metadataFileDate.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning names the FolderModifiedDate setting's column
                                    // and the raw value.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FolderModifiedDate +
                                             Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat +
                                             dateTimeStringFormat;
                                    // A failure gives MinValue.
                                    NewFolderLastModifiedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The flag stays raised once any log content exists.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }

            }
            else
            {
                // Failed validation logs its text; no folder dates are touched.
                _metaResultLogContent = AppendLog(_metaResultLogContent, error);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }

        }

        /// <summary>
        /// This method is used to set the discussion board last updated date
        /// </summary>
        private void SetDiscussionBoardLastUpdatedDateFromMetadata(FolderDetails wDiscussionTopic)
        {
            string error = "";
            // false requests the non-file validation. An invalid configuration skips all
            // discussion board date handling.
            error = CheckIfDateIsValidInMetadataFile(false);
            if (error == "")
            {
                // Only the last-updated date exists for discussion boards. When its import is off,
                // NewDiscussionBoardModifiedDate keeps its prior value.
                if (_activityRealValues.Metadata.ImportDiscussionBoardLastUpdatedDate)
                {
                    string metadataFileDateTime = "";
                    // browseMetadataRow holds the warning text built in the catch below, not a
                    // row.
                    string browseMetadataRow = "";

                    switch (_activityRealValues.Metadata.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means MinValue.
                            NewDiscussionBoardModifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // This overload takes the date from the given topic's DateModified and
                            // records it for the tree as well.
                            NewDiscussionBoardModifiedDate = wDiscussionTopic.DateModified;
                            _discussionBoardModifiedDateForTree = NewDiscussionBoardModifiedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset first, so a missing row or a bad value yields MinValue.
                            NewDiscussionBoardModifiedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // The raw cell comes from the column named by the
                                // DiscussionBoardLastUpdatedDate setting.
                                metadataFileDateTime = metadataRow[_activityRealValues.Metadata.DiscussionBoardLastUpdatedDate].ToString();

                                // sTemp is the combined lookup format: date format,
                                // Constants.Spaces, time format.
                                string sTemp = string.Concat(_activityRealValues.Lookup.DateFormat, Constants.Spaces, _activityRealValues.Lookup.TimeFormat);
                                try
                                {
                                    // An empty trimmed format means loose DateTime.Parse;
                                    // otherwise the cell must match sTemp exactly.
                                    if (sTemp.Trim() == "")
                                        NewDiscussionBoardModifiedDate = DateTime.Parse(metadataFileDateTime);
                                    else
                                        NewDiscussionBoardModifiedDate = DateTime.ParseExact(metadataFileDateTime, sTemp.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning names the setting's column and includes the
                                    // parser message and the raw cell text.
                                    browseMetadataRow = Constants.Status.Warning + _activityRealValues.Metadata.DiscussionBoardLastUpdatedDate + Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat + metadataFileDateTime;
                                    // A parse failure gives MinValue.
                                    NewDiscussionBoardModifiedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, browseMetadataRow);

                                    // The flag is sticky and raised whenever the log holds any
                                    // text.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }
            }
            else
            {
                // Failed validation logs its text; the discussion board date is not changed.
                _metaResultLogContent = AppendLog(_metaResultLogContent, error);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }
        }

        /// <summary>
        /// Same steps as the overload that takes a topic, except for the SharePointColumn option.
        /// There it does not assign NewDiscussionBoardModifiedDate, and only copies the value the
        /// field already holds into the tree field, so the caller must set that field beforehand.
        /// </summary>
        private void SetDiscussionBoardLastUpdatedDateFromMetadata()
        {
            string error = "";
            // false selects the same non-file validation that folders use.
            error = CheckIfDateIsValidInMetadataFile(false);
            if (error == "")
            {
                // When import of the last-updated date is off, nothing is changed.
                if (_activityRealValues.Metadata.ImportDiscussionBoardLastUpdatedDate)
                {
                    string metadataFileDateTime = "";
                    string browseMetadataRow = "";

                    switch (_activityRealValues.Metadata.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means MinValue.
                            NewDiscussionBoardModifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // The existing value is copied only to the tree field; no date is read
                            // here.
                            _discussionBoardModifiedDateForTree = NewDiscussionBoardModifiedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset first, so absent rows and parse failures both end at MinValue.
                            NewDiscussionBoardModifiedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // The cell from the DiscussionBoardLastUpdatedDate column is
                                // converted with ToString.
                                metadataFileDateTime = metadataRow[_activityRealValues.Metadata.DiscussionBoardLastUpdatedDate].ToString();

                                // The format is built the same way as in the other overload.
                                string sTemp = string.Concat(_activityRealValues.Lookup.DateFormat, Constants.Spaces, _activityRealValues.Lookup.TimeFormat);
                                try
                                {
                                    // Loose parse when the format is empty, exact parse otherwise.
                                    if (sTemp.Trim() == "")
                                        NewDiscussionBoardModifiedDate = DateTime.Parse(metadataFileDateTime);
                                    else
                                        NewDiscussionBoardModifiedDate = DateTime.ParseExact(metadataFileDateTime, sTemp.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning has the same layout as in the topic overload.
                                    browseMetadataRow = Constants.Status.Warning + _activityRealValues.Metadata.DiscussionBoardLastUpdatedDate + Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat + metadataFileDateTime;
                                    // A parse failure yields MinValue.
                                    NewDiscussionBoardModifiedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, browseMetadataRow);

                                    // The flag stays raised once any log text exists.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }
            }
            else
            {
                // Failed validation only logs and raises the flag.
                _metaResultLogContent = AppendLog(_metaResultLogContent, error);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }
        }

        /// <summary>
        /// This method is used to set file created dateTime and modified dateTime as exact dateTime that is present in the metadata file
        /// </summary>
        private void SetFileDateTimeFromMetadata(XPlicaResponse sSite)
        {
            // Follows the same steps as the ResultValues overload. It resolves the file dates from
            // the settings, metadataRow and the existing New*Date fields, and writes the results
            // into the same shared fields.
            string error = "";
            // true selects file-level validation; failure skips both dates.
            error = CheckIfDateIsValidInMetadataFile(true);
            if (error == "")
            {
                // Created date, only when its import is enabled.
                if (_activityRealValues.Metadata.ImportFileCreatedDate)
                {
                    string MetadataFileDateTime = "";
                    string sError = "";
                    switch (_activityRealValues.Metadata.FileCreatedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means MinValue.
                            NewFileCreatedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // Copies the NewFileCreatedDate value already set by the caller into
                            // the tree field; it is not assigned here.
                            _fileCreatedDateForTree = NewFileCreatedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset before reading, so every failure path ends at MinValue.
                            NewFileCreatedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // Raw text from the FileCreatedDate column of the current row.
                                MetadataFileDateTime = metadataRow[_activityRealValues.Metadata.FileCreatedDate].ToString();
                                // The combined lookup layout. With "dd/MM/yyyy" and "HH:mm" joined
                                // by a single space, the cell must be written exactly as
                                // "dd/MM/yyyy HH:mm".
                                string lookupfileDateTimeFormat = _activityRealValues.Lookup.DateFormat + Constants.Spaces + _activityRealValues.Lookup.TimeFormat;
                                try
                                {
                                    // Empty format means a loose parse in the current culture;
                                    // otherwise an exact match is required.
                                    if (lookupfileDateTimeFormat.Trim() == "")
                                        NewFileCreatedDate = DateTime.Parse(MetadataFileDateTime);
                                    else
                                        NewFileCreatedDate = DateTime.ParseExact(MetadataFileDateTime, lookupfileDateTimeFormat.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning carries the column setting, the parser message
                                    // and the raw text.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FileCreatedDate + Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat + MetadataFileDateTime;
                                    // A failure yields MinValue.
                                    NewFileCreatedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The flag is sticky across the item and reflects any logged
                                    // text.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }

                // Modified date, handled independently of the created date.
                if (_activityRealValues.Metadata.ImportFileModifiedDate)
                {
                    string dateTimeStringFormat = "";
                    string sError = "";

                    switch (_activityRealValues.Metadata.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            // No update option means MinValue.
                            NewFileLastModifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // Only the existing NewFileLastModifiedDate value is copied to the
                            // tree field.
                            _fileModifiedDateForTree = NewFileLastModifiedDate;
                            break;
                        case SystemDateUpdateOptions.MetadataFileColumn:
                            // Reset first.
                            NewFileLastModifiedDate = DateTime.MinValue;
                            if (metadataRow != null)
                            {
                                // The variable holds the raw modified-date cell, not a format.
                                dateTimeStringFormat = metadataRow[_activityRealValues.Metadata.FileModifiedDate].ToString();
                                // The same combined lookup format as the created date.
                                string metadataFileDate = string.Concat(_activityRealValues.Lookup.DateFormat, Constants.Spaces, _activityRealValues.Lookup.TimeFormat);

                                try
                                {
                                    // Loose parse when the format is empty, exact parse otherwise.
                                    if (metadataFileDate.Trim() == "")
                                        NewFileLastModifiedDate = DateTime.Parse(dateTimeStringFormat);
                                    else
                                        NewFileLastModifiedDate = DateTime.ParseExact(dateTimeStringFormat, metadataFileDate.Trim(), Thread.CurrentThread.CurrentCulture.DateTimeFormat);
                                }
                                catch (Exception exp)
                                {
                                    // The warning names the FileModifiedDate setting's column and
                                    // shows the raw cell value.
                                    sError = Constants.Status.Warning + _activityRealValues.Metadata.FileModifiedDate +
                                             Constants.Errors.ConvertDate + exp.Message + Constants.CRLF + Constants.DateFormat +
                                             dateTimeStringFormat;
                                    // A failure yields MinValue.
                                    NewFileLastModifiedDate = DateTime.MinValue;
                                    _metaResultLogContent = AppendLog(_metaResultLogContent, sError);

                                    // The flag stays raised once any log text exists.
                                    _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                                }
                            }
                            break;
                    }
                }
            }
            else
            {
                // Failed validation: the text is logged and no dates are changed.
                _metaResultLogContent = AppendLog(_metaResultLogContent, error);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }
        }

        /// <summary>
        /// This method is used to update created By and last modified by as specific name that is present in the metadata file
        /// </summary>
        private void SetFileMetadataCreatedModifiedByName(XPlicaResponse _oDestinationDocument)
        {
            string checkValidUsers = "";

            // true selects the file-level user validation. A non-empty result skips both user
            // lookups and is handled in the else branch, where Halt can stop the item.
            checkValidUsers = CheckIfValidUserInMetadataFileForDestinationSite(true);

            if (checkValidUsers == "")
            {
                // Created-by is resolved only when its import is enabled. The result is kept in
                // _oDestinationDocumentCreatedByAlias for later use.
                if (_activityRealValues.Metadata.ImportFileCreatedBy)
                {
                    string sError = "";
                    // The option decides where the user comes from: nowhere, the source file's
                    // author, a fixed user from the settings, or a metadata file column.
                    SystemUserUpdateOptions fileCreatedByOption = _activityRealValues.Metadata.FileCreatedByOptions;
                    switch (fileCreatedByOption)
                    {
                        case SystemUserUpdateOptions.None:
                            // None only clears the user value; the alias field keeps whatever it
                            // held before.
                            _fileCreatedUsersValueFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            // The source file's Author is converted as an alias on the destination
                            // site. This case does not assign _fileCreatedUsersValueFromMetaFile,
                            // so the user value passed to the error check next is whatever that
                            // field already holds.
                            _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileDetails.Author,
                                                                                                          Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            // Gives non-empty text only when the conversion returned the NotFound
                            // or Invalid marker. Any other converted value counts as success.
                            sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:
                            // Specific uses the single user stored in the settings for every file,
                            // interpreted with SystemUserIDQueryType.
                            _fileCreatedUsersValueFromMetaFile = _activityRealValues.Metadata.FileCreatedBy;
                            _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileCreatedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Metadata.SystemUserIDQueryType);
                            sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:
                            if (metadataRow != null)
                            {
                                // The user is read from the FileCreatedBy column of the current
                                // row and interpreted with the metadata file's own user ID query
                                // type. A null row leaves both fields unchanged and no error.
                                _fileCreatedUsersValueFromMetaFile = metadataRow[_activityRealValues.Metadata.FileCreatedBy].ToString();
                                _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileCreatedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Lookup.MetadataUserIDQueryType);
                                sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            }
                            break;

                    }
                    // A conversion failure is logged and raises the error flag. Under Halt it also
                    // marks the run as failed, but processing continues to modified-by.
                    if (sError != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, sError);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                        if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                        {
                            // Only the flag is set here; the method still goes on to resolve
                            // modified-by.
                            _hasExceptionOccured = true;
                        }
                    }
                }
                // Modified-by follows the same four options, using LastSavedBy for the
                // SharePointColumn case.
                if (_activityRealValues.Metadata.ImportFileModifiedBy)
                {
                    string sError = "";

                    switch (_activityRealValues.Metadata.FileModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.None:

                            // None only clears the user value.
                            _fileModifiedUsersValueFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            // The source file's LastSavedBy is converted as an alias;
                            // _fileModifiedUsersValueFromMetaFile is not assigned in this case.
                            _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileDetails.LastSavedBy,
                                                                                                          Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            // Non-empty only for the NotFound or Invalid markers.
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:

                            // A fixed user from the settings, interpreted with
                            // SystemUserIDQueryType.
                            _fileModifiedUsersValueFromMetaFile = _activityRealValues.Metadata.FileModifiedBy;
                            _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileModifiedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Metadata.SystemUserIDQueryType);
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:

                            if (metadataRow != null)
                            {
                                // Read from the FileModifiedBy column of the current row; skipped
                                // when the row is null.
                                _fileModifiedUsersValueFromMetaFile = metadataRow[_activityRealValues.Metadata.FileModifiedBy].ToString();

                                // Converted with the metadata file's user ID query type.
                                _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileModifiedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Lookup.MetadataUserIDQueryType);
                                sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            }

                            break;


                    }
                    // Logged and flagged like created-by. Under Halt the method returns at once,
                    // which here only ends a method that is already at its last step.
                    if (sError != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, sError);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                        if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                        {
                            _hasExceptionOccured = true;
                            return;
                        }
                    }
                }
            }
            else
            {
                // Failed user validation is logged instead of resolving any users. Under Halt the
                // run is marked as failed.
                _metaResultLogContent = AppendLog(_metaResultLogContent, checkValidUsers);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                {
                    _hasExceptionOccured = true;
                }
            }
        }

        /// <summary>
        /// This method is used to update created By and last modified by as specific name that is present in the metadata file
        /// </summary>
        private void SetFolderMetadataCreatedModifiedByName(FolderDetails parentFolder, FolderDetails oDestinationDocument)
        {
            string checkValidUsers = "";

            // false selects the folder-level user validation.
            checkValidUsers = CheckIfValidUserInMetadataFileForDestinationSite(false);

            if (checkValidUsers == "")
            {
                // Folder created-by, only when its import is enabled.
                if (_activityRealValues.Metadata.ImportFolderCreatedBy)
                {
                    string checkErrorDocCreated = "";

                    // The same four sources as for files, read from the folder settings.
                    SystemUserUpdateOptions folderCreatedByOption = _activityRealValues.Metadata.FolderCreatedByOptions;
                    switch (folderCreatedByOption)
                    {
                        case SystemUserUpdateOptions.None:
                            // None clears only the user value, leaving the alias unchanged.
                            _folderCreatedUsersValureFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:

                            // The creator is taken from the oDestinationDocument argument and
                            // stored as the user value, so any error message names that user. It
                            // is then converted as an alias.
                            _folderCreatedUsersValureFromMetaFile = oDestinationDocument.CreatedBy;
                            _oDestinationFolderCreatedByAlias =
                                             _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderCreatedUsersValureFromMetaFile,
                                             Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            // Non-empty only when the conversion returned the NotFound or Invalid
                            // marker.
                            checkErrorDocCreated = GetUserConversionError(Constants.ColumnNames.CreatedBy, _folderCreatedUsersValureFromMetaFile, _oDestinationFolderCreatedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:
                            // A fixed folder user from the settings, interpreted with
                            // SystemUserIDQueryType.
                            _folderCreatedUsersValureFromMetaFile = _activityRealValues.Metadata.FolderCreatedBy;
                            _oDestinationFolderCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderCreatedUsersValureFromMetaFile,
                                                                                                          _activityRealValues.Metadata.SystemUserIDQueryType);
                            checkErrorDocCreated = GetUserConversionError(Constants.ColumnNames.CreatedBy, _folderCreatedUsersValureFromMetaFile, _oDestinationFolderCreatedByAlias);
                            break;

                        case SystemUserUpdateOptions.MetadataFileColumn:
                            if (metadataRow != null)
                            {
                                // Read from the FolderCreatedBy column of the current row; nothing
                                // changes when the row is null.
                                _folderCreatedUsersValureFromMetaFile = metadataRow[_activityRealValues.Metadata.FolderCreatedBy].ToString();
                                // Converted with the metadata file's user ID query type.
                                _oDestinationFolderCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderCreatedUsersValureFromMetaFile,
                                                                                                         _activityRealValues.Lookup.MetadataUserIDQueryType);
                                checkErrorDocCreated = GetUserConversionError(Constants.ColumnNames.CreatedBy, _folderCreatedUsersValureFromMetaFile, _oDestinationFolderCreatedByAlias);
                            }

                            break;
                    }
                    // Folder user errors are logged and flagged. This method never sets
                    // _hasExceptionOccured, whatever the fail-safe option.
                    if (checkErrorDocCreated != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, checkErrorDocCreated);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                    }
                }
                // Folder modified-by uses the same four sources.
                if (_activityRealValues.Metadata.ImportFolderModifiedBy)
                {
                    string sError = "";
                    switch (_activityRealValues.Metadata.FolderModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.None:

                            // None clears only the user value.
                            _folderModifiedUsersValureFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            // The last modifier comes from the oDestinationDocument argument and
                            // is converted as an alias.
                            _folderModifiedUsersValureFromMetaFile = oDestinationDocument.LastModifiedBy;
                            _oDestinationFolderModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderModifiedUsersValureFromMetaFile,
                                                                                                                       Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _folderModifiedUsersValureFromMetaFile, _oDestinationFolderModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:
                            // A fixed folder user from the settings.
                            _folderModifiedUsersValureFromMetaFile = _activityRealValues.Metadata.FolderModifiedBy;
                            _oDestinationFolderModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderModifiedUsersValureFromMetaFile,
                                                                                                                       _activityRealValues.Metadata.SystemUserIDQueryType);
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _folderModifiedUsersValureFromMetaFile, _oDestinationFolderModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:
                            if (metadataRow != null)
                            {
                                // Read from the FolderModifiedBy column when a row exists.
                                _folderModifiedUsersValureFromMetaFile = metadataRow[_activityRealValues.Metadata.FolderModifiedBy].ToString();
                                // Converted with the metadata file's user ID query type.
                                _oDestinationFolderModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_folderModifiedUsersValureFromMetaFile,
                                                                                                                      _activityRealValues.Lookup.MetadataUserIDQueryType);
                                sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _folderModifiedUsersValureFromMetaFile, _oDestinationFolderModifiedByAlias);
                            }

                            break;
                    }
                    // The error is logged and flagged, then the method returns. That is also its
                    // last step.
                    if (sError != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, sError);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                        return;
                    }
                }
            }
            else
            {
                // Failed validation is logged and flagged; no folder users are resolved, and Halt
                // is not checked here.
                _metaResultLogContent = AppendLog(_metaResultLogContent, checkValidUsers);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
            }
        }


        /// <summary>
        /// Resolves file created-by and modified-by the same way as the XPlicaResponse overload. It
        /// reads users from _fileDetails, the settings or metadataRow, converts them on the
        /// destination site into the alias fields, and logs NotFound or Invalid results, with Halt
        /// setting _hasExceptionOccured.
        /// </summary>
        private void SetFileMetadataCreatedModifiedByName(ResultValues oDestinationDocument)
        {
            string checkValidUsers = "";

            // true selects file-level user validation; a failure skips both lookups.
            checkValidUsers = CheckIfValidUserInMetadataFileForDestinationSite(true);

            if (checkValidUsers == "")
            {
                // Created-by is resolved only when its import is enabled.
                if (_activityRealValues.Metadata.ImportFileCreatedBy)
                {
                    string sError = "";
                    SystemUserUpdateOptions fileCreatedByOption = _activityRealValues.Metadata.FileCreatedByOptions;
                    switch (fileCreatedByOption)
                    {
                        case SystemUserUpdateOptions.None:
                            // None clears the user value only.
                            _fileCreatedUsersValueFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            // Converts the source file's Author as an alias;
                            // _fileCreatedUsersValueFromMetaFile is not assigned in this case.
                            _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileDetails.Author,
                                                                                                          Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            // Non-empty only for the NotFound or Invalid markers.
                            sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:
                            // A fixed user from the settings, interpreted with
                            // SystemUserIDQueryType.
                            _fileCreatedUsersValueFromMetaFile = _activityRealValues.Metadata.FileCreatedBy;
                            _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileCreatedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Metadata.SystemUserIDQueryType);
                            sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:
                            if (metadataRow != null)
                            {
                                // Read from the FileCreatedBy column when metadataRow is present.
                                _fileCreatedUsersValueFromMetaFile = metadataRow[_activityRealValues.Metadata.FileCreatedBy].ToString();
                                _oDestinationDocumentCreatedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileCreatedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Lookup.MetadataUserIDQueryType);
                                sError = GetUserConversionError(Constants.ColumnNames.CreatedBy, _fileCreatedUsersValueFromMetaFile, _oDestinationDocumentCreatedByAlias);
                            }
                            break;

                    }
                    // Logged and flagged. Under Halt the run is marked as failed, but modified-by
                    // is still processed.
                    if (sError != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, sError);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                        if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                        {
                            _hasExceptionOccured = true;
                        }
                    }
                }
                // Modified-by uses the same four options.
                if (_activityRealValues.Metadata.ImportFileModifiedBy)
                {
                    string sError = "";

                    switch (_activityRealValues.Metadata.FileModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.None:

                            // None clears the user value only.
                            _fileModifiedUsersValueFromMetaFile = string.Empty;
                            break;
                        case SystemUserUpdateOptions.SharePointColumn:
                            // Converts the source file's LastSavedBy as an alias.
                            _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileDetails.LastSavedBy,
                                                                                                          Pelvera.Office.SharePoint.Remoting.RequestManagement.UserIDQueryType.Alias);
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.Specific:

                            // A fixed user from the settings.
                            _fileModifiedUsersValueFromMetaFile = _activityRealValues.Metadata.FileModifiedBy;
                            _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileModifiedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Metadata.SystemUserIDQueryType);
                            sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            break;
                        case SystemUserUpdateOptions.MetadataFileColumn:

                            if (metadataRow != null)
                            {
                                // Read from the FileModifiedBy column when a row exists.
                                _fileModifiedUsersValueFromMetaFile = metadataRow[_activityRealValues.Metadata.FileModifiedBy].ToString();

                                _oDestinationDocumentLastModifiedByAlias = _sharePointFileService[this._destinationSite].ConverProvidedIdentity(_fileModifiedUsersValueFromMetaFile,
                                                                                                          _activityRealValues.Lookup.MetadataUserIDQueryType);
                                sError = GetUserConversionError(Constants.ColumnNames.ModifiedBy, _fileModifiedUsersValueFromMetaFile, _oDestinationDocumentLastModifiedByAlias);
                            }

                            break;


                    }
                    // Logged and flagged; under Halt the method marks the failure and returns.
                    if (sError != string.Empty)
                    {
                        _metaResultLogContent = AppendLog(_metaResultLogContent, sError);
                        _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                        if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                        {
                            _hasExceptionOccured = true;
                            return;
                        }
                    }
                }
            }
            else
            {
                // Failed validation is logged; under Halt the run is marked as failed.
                _metaResultLogContent = AppendLog(_metaResultLogContent, checkValidUsers);
                _metadatafileHasdatetimeError = _metadatafileHasdatetimeError || _metaResultLogContent != string.Empty;
                if (_activityRealValues.Metadata.SystemUserFailSafeOptions == SystemUserFailSafeOptions.Halt)
                {
                    _hasExceptionOccured = true;
                }
            }
        }

        /// <summary>
        /// Maps a converted identity to a warning. For example, converting a user who is not on the
        /// destination site yields the NotFound marker, and the result is Warning, the column name,
        /// the user-not-found text and the original user value. An empty result means the
        /// conversion succeeded.
        /// </summary>
        private string GetUserConversionError(string columnName, string userValue, string convertedValue)
        {
            string sError = string.Empty;
            // Only exact matches with the two marker values count as failures. Any other string,
            // including an empty one, returns an empty error.
            if (convertedValue == Constants.UserIdentity.NotFound)
            {
                sError = Constants.Status.Warning + columnName + Constants.Errors.UserNotFound + userValue;
            }
            else if (convertedValue == Constants.UserIdentity.Invalid)
            {
                sError = Constants.Status.Warning + columnName + Constants.Errors.InvalidUser + userValue;
            }
            return sError;
        }

        #endregion
    }
}
