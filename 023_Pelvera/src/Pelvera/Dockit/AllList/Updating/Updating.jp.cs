/*
 * Works out the created and last-modified dates to apply when a file or folder item is
 * synchronized, and records them in the item's history when history details are enabled. Each of
 * the two UpdateSystemDates overloads first validates the metadata settings and then handles each
 * enabled date through the same pipeline: choose a value from the configured option, fall back to
 * an alternate date on error, then add any error text to the shared metadataValidationMsg. The
 * results are left in instance fields such as fileCreatedDate, actionCreatedDate and
 * folderModifiedDate, which the history step reads. HasErrorsDocSync is only ever raised, never
 * cleared.
 */
namespace Pelvera.DocKIT.AllList.Updating
{
    using System;
    using System.Globalization;
    using Pelvera.DocKIT.Controls;
    using Pelvera.DocKIT.AllList.Updating.Common;
    using Pelvera.DocKIT.AllList.Updating.Synchronization;
    using Pelvera.DocKIT.AllList.Updating.Utilities;

    public partial class ListUpdater : UpdatingBase, IUpdating
    {

        /// <summary>
        /// File overload: the created date is resolved before the modified date, and each is
        /// skipped when its Import option is off. The outcome goes to
        /// fileCreatedDate/fileModifiedDate, or to actionCreatedDate/actionModifiedDate for the
        /// CurrentDateTime option, and error text goes to metadataValidationMsg.
        /// </summary>
        private void UpdateSystemDates(FileSyncItem e)
        {
            string ErrMsg = "";
            // The true argument selects validation of the file settings. A non-empty result skips
            // all date work, and the else branch at the end records the returned text as the
            // error.
            ErrMsg = ValidateMetadataSettings(true);
            if (ErrMsg == "")
            {
                // Is 'Created date' import option enabled?
                if (config.Metadata.ImportFileCreatedDate)
                {
                    // Raw cell text for the Column option. It stays empty for the other options.
                    string getFileCreatedDateSource = "";
                    string msgCreatedDateFormat = "";
                    // Set only when the alternate date also fails to parse. Its emptiness decides
                    // which message the fallback step keeps.
                    string msgCreatedDateFormatAlt = String.Empty;
                    DateTime tStart = DateTime.MinValue;

                    // actionCreatedDate is reset to MinValue so the history step below writes the
                    // resolved fileCreatedDate. Only a successful CurrentDateTime lookup changes
                    // that.
                    actionCreatedDate = tStart;
                    // On Action type, set the 'Created date'
                    SystemDateUpdateOptions option = config.Metadata.FileCreatedDateOptions;
                    // Each case either sets fileCreatedDate or actionCreatedDate, or leaves
                    // msgCreatedDateFormat non-empty to trigger the alternate-date fallback after
                    // the switch.
                    switch (option)
                    {
                        case SystemDateUpdateOptions.UpdationTime:
                            // Uses the local clock at the moment this line runs, not a value from
                            // the source.
                            fileCreatedDate = DateTime.Now;// Update date with the run time
                            break;
                        case SystemDateUpdateOptions.MinDate:
                            // The preset MinValue is replaced whenever the parse succeeds. When it
                            // fails, the catch sets the date to now, so MinValue is never the
                            // final result of this case.
                            fileCreatedDate = DateTime.MinValue;
                            try
                            {
                                // The configured text is parsed with the current culture. For
                                // example, "01/02/2020" gives 2 January under en-US but 1 February
                                // under a day-first culture such as en-GB.
                                fileCreatedDate = DateTime.Parse(config.Metadata.FileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                // Records the parser's reason and the offending configured text.
                                // Because this message is not empty, the alternate-date fallback
                                // below runs.
                                msgCreatedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + config.Metadata.FileCreatedDate + ResourceStrings.InvalidDateSuffix();
                                fileCreatedDate = DateTime.Now;// Update date with the run time
                            }

                            break;
                        case SystemDateUpdateOptions.Column:
                            // Preset to now, so when there is no source row the date is the run
                            // time and no error message is produced.
                            fileCreatedDate = DateTime.Now;// Update date with the run time
                            if (sourceRow != null)
                            {
                                // FileCreatedDate holds a column name in this mode, not a date,
                                // and the cell is read as text.
                                if (sourceTable.Columns.Contains(config.Metadata.FileCreatedDate))
                                    getFileCreatedDateSource = sourceRow[config.Metadata.FileCreatedDate].ToString();
                                else
                                {
                                    // When the column is missing, the current time as
                                    // default-formatted text is used as the source, and the
                                    // message notes the missing column. If the parse below then
                                    // fails, that message is replaced by the parse error.
                                    getFileCreatedDateSource = DateTime.Now.ToString();
                                    msgCreatedDateFormat = ResourceStrings.ColumnNotFoundPrefix() + config.Metadata.FileCreatedDate + ResourceStrings.ColumnNotFoundSuffix();
                                }

                                // The lookup date and time formats are joined into one exact
                                // pattern. For example, "yyyy-MM-dd" and "HH:mm" joined by the
                                // separator mean a cell must match that exact shape.
                                String dateFormat = config.Lookup.DateFormat + ResourceStrings.Separator() + config.Lookup.TimeFormat;
                                try
                                {
                                    // If the joined pattern trims to nothing, the text is parsed
                                    // freely with the current culture. Otherwise it must match the
                                    // pattern exactly under the invariant culture, so extra
                                    // seconds or a different order throw.
                                    if (dateFormat.Trim() == "")
                                        fileCreatedDate = DateTime.Parse(getFileCreatedDateSource, System.Globalization.CultureInfo.CurrentCulture);
                                    else
                                        fileCreatedDate = DateTime.ParseExact(getFileCreatedDateSource, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                                catch (Exception ex)
                                {
                                    // This overwrites any earlier column-not-found message. The
                                    // text includes the column name, the parser's reason and the
                                    // formatted cell value, and the date falls back to now.
                                    msgCreatedDateFormat = ResourceStrings.ColumnDateParseErrorPrefix() + config.Metadata.FileCreatedDate + ResourceStrings.ColumnDateParseErrorReason() + ex.Message + ResourceStrings.Separator() + ValueFormatter.Format(getFileCreatedDateSource);
                                    fileCreatedDate = DateTime.Now;// Update date with the run time
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentDateTime: // Update the Created date with the document action date/time.
                            String value = "";
                            try
                            {
                                // The date comes from the sync item itself. fileCreatedDate is not
                                // assigned in this case and keeps whatever value it already held.
                                actionCreatedDate = e.GetCreatedDate();
                            }
                            catch (Exception ex)
                            {
                                msgCreatedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + value + ResourceStrings.InvalidDateSuffix();
                                // Setting actionCreatedDate back to MinValue makes the history
                                // step use fileCreatedDate, which the alternate fallback below may
                                // have set.
                                actionCreatedDate = DateTime.MinValue;
                            }
                            break;
                        default:
                            // An option value without a case leaves the date fields untouched and
                            // only reports the option's name.
                            msgCreatedDateFormat = ResourceStrings.UnknownOptionPrefix() + config.Metadata.FileCreatedDateOptions.ToString() + ResourceStrings.CreatedDateOptionSuffix();
                            break;
                    }
                    // The fallback runs only when the chosen option produced an error message. A
                    // successful primary value is never replaced by the alternate.
                    if (!String.IsNullOrEmpty(msgCreatedDateFormat))
                    {
                        // The alternate is used unless it equals the NoAlternateDate marker,
                        // compared case-insensitively with the invariant culture.
                        if (!String.Equals(syncSettings.MetadataSettings.AlternateFileCreatedDate, ResourceStrings.NoAlternateDate(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // On success the alternate replaces the date set in the switch. On
                                // failure that date stays as it was.
                                fileCreatedDate = DateTime.Parse(syncSettings.MetadataSettings.AlternateFileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                msgCreatedDateFormatAlt = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + syncSettings.MetadataSettings.AlternateFileCreatedDate + ResourceStrings.InvalidDateSuffix();
                            }
                            // If the alternate parsed, a note that it was applied is appended to
                            // the original error. If not, the whole message is replaced by one
                            // naming the primary and alternate values from the sync settings.
                            if (String.IsNullOrEmpty(msgCreatedDateFormatAlt))
                                msgCreatedDateFormat += (ResourceStrings.AlternateDateAppliedPrefix() + syncSettings.MetadataSettings.AlternateFileCreatedDate + ResourceStrings.AlternateDateAppliedSuffix());
                            else
                                msgCreatedDateFormat = (ResourceStrings.CreatedDateAlternateFailedPrefix() + syncSettings.MetadataSettings.FileCreatedDate + ResourceStrings.AlternateFailedSeparator() + syncSettings.MetadataSettings.AlternateFileCreatedDate + ResourceStrings.AlternateFailedSuffix());
                        }
                        else
                            msgCreatedDateFormat += ResourceStrings.NoAlternateDateConfigured();
                    }
                    // Adds this date's message, which may be empty, to the message accumulated
                    // across dates and items.
                    metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, msgCreatedDateFormat);
                    // The flag depends on the whole accumulated message. Once any earlier message
                    // exists it stays true, and nothing here resets it to false.
                    HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
                    // History values are written only when the item's settings enable history
                    // details. The date fields above are set either way.
                    if (e.GetSettings().IsHistoryDetailsEnabled())
                    {
                        // The Created date history field is looked up by its resource name.
                        HistoryField historyDetailsCreatedDate = historyDetails.GetFields().GetField(ResourceStrings.CreatedDateField());

                        // MinValue means no action date was taken, so the resolved fileCreatedDate
                        // is written instead of the action date.
                        if (actionCreatedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            // The kind is set to Unspecified only around this write and set back
                            // to Utc straight after, so later writes see Utc again.
                            historyDetails.SetDateTimeKind(DateTimeKind.Unspecified);
                            e.SetHistoryValue(historyDetailsCreatedDate, fileCreatedDate.ToString(ResourceStrings.HistoryDateFormat()));
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            // The action date is written with the kind set to Utc.
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                            e.SetHistoryValue(historyDetailsCreatedDate, actionCreatedDate.ToString(ResourceStrings.HistoryDateFormat()));
                        }
                    }
                }
                // Is 'Last modified date' import option enabled?
                if (config.Metadata.ImportFileModifiedDate)
                {
                    // The modified-date locals mirror the created-date ones above, and the cases
                    // work the same way but target fileModifiedDate.
                    string getFileModifiedDateSource = "";
                    string msgModifiedDateFormat = "";
                    string msgModifiedDateFormatAlt = string.Empty;
                    // Unlike the created path, actionModifiedDate is not reset before this switch.
                    // Only the CurrentDateTime case assigns it here, so its existing value decides
                    // the history branch in the other cases.
                    switch (config.Metadata.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.UpdationTime:
                            fileModifiedDate = DateTime.Now;// Update date with the run time
                            break;
                        case SystemDateUpdateOptions.MinDate:
                            fileModifiedDate = DateTime.MinValue;
                            try
                            {
                                fileModifiedDate = DateTime.Parse(config.Metadata.FileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                msgModifiedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + config.Metadata.FileModifiedDate + ResourceStrings.InvalidDateSuffix();
                                fileModifiedDate = DateTime.Now;// Update date with the run time
                            }

                            break;
                        case SystemDateUpdateOptions.Column:
                            // Preset to now, so a missing source row yields the run time with no
                            // message.
                            fileModifiedDate = DateTime.Now;// Update date with the run time
                            if (sourceRow != null)
                            {
                                if (sourceTable.Columns.Contains(config.Metadata.FileModifiedDate))
                                    getFileModifiedDateSource = sourceRow[config.Metadata.FileModifiedDate].ToString();
                                else
                                {
                                    // As in the created path, a missing column substitutes the
                                    // current time as text, and the message can be overwritten by
                                    // a later parse error.
                                    getFileModifiedDateSource = DateTime.Now.ToString();
                                    msgModifiedDateFormat = ResourceStrings.ColumnNotFoundPrefix() + config.Metadata.FileModifiedDate + ResourceStrings.ColumnNotFoundSuffix();
                                }
                                // The same joined pattern as the created path. Both dates in one
                                // row must therefore share a layout.
                                String dateFormat = config.Lookup.DateFormat + ResourceStrings.Separator() + config.Lookup.TimeFormat;
                                try
                                {
                                    // An empty trimmed pattern means a free parse with the current
                                    // culture. Otherwise the parse is exact with the invariant
                                    // culture.
                                    if (dateFormat.Trim() == "")
                                        fileModifiedDate = DateTime.Parse(getFileModifiedDateSource, System.Globalization.CultureInfo.CurrentCulture);
                                    else
                                        fileModifiedDate = DateTime.ParseExact(getFileModifiedDateSource, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                                catch (Exception ex)
                                {
                                    msgModifiedDateFormat = ResourceStrings.ColumnDateParseErrorPrefix() + config.Metadata.FileModifiedDate + ResourceStrings.ColumnDateParseErrorReason() + ex.Message + ResourceStrings.Separator() + ValueFormatter.Format(getFileModifiedDateSource);
                                    // A failed column parse leaves the modified date at the run
                                    // time, with the reason recorded in the message.
                                    fileModifiedDate = DateTime.Now;// Update date with the run time
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentDateTime: // Update the Last modified date with the document action date/time.
                            String value1 = "";
                            try
                            {
                                // The item's own modified date is stored in actionModifiedDate,
                                // and fileModifiedDate is not touched on success.
                                actionModifiedDate = e.GetModifiedDate();
                            }
                            catch (Exception ex)
                            {
                                msgModifiedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + value1 + ResourceStrings.InvalidDateSuffix();
                                fileModifiedDate = DateTime.MinValue;
                            }

                            break;
                        default:
                            // An unrecognised option is reported by name and produces no date.
                            msgModifiedDateFormat = ResourceStrings.UnknownOptionPrefix() + config.Metadata.FileModifiedDateOptions.ToString() + ResourceStrings.ModifiedDateOptionSuffix();
                            break;
                    }
                    // The alternate modified date is tried only when the primary selection left an
                    // error message.
                    if (!String.IsNullOrEmpty(msgModifiedDateFormat))
                    {
                        if (!String.Equals(syncSettings.MetadataSettings.AlternateFileModifiedDate, ResourceStrings.NoAlternateDate(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // A successful parse here replaces fileModifiedDate and adds an
                                // applied note to the message.
                                fileModifiedDate = DateTime.Parse(syncSettings.MetadataSettings.AlternateFileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                msgModifiedDateFormatAlt = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + syncSettings.MetadataSettings.AlternateFileModifiedDate + ResourceStrings.InvalidDateSuffix();
                            }
                            // The same choice as for the created date: an appended note on
                            // success, or a full replacement naming both values on failure.
                            if (String.IsNullOrEmpty(msgModifiedDateFormatAlt))
                                msgModifiedDateFormat += (ResourceStrings.AlternateDateAppliedPrefix() + syncSettings.MetadataSettings.AlternateFileModifiedDate + ResourceStrings.AlternateDateAppliedSuffix());
                            else
                                msgModifiedDateFormat = (ResourceStrings.ModifiedDateAlternateFailedPrefix() + syncSettings.MetadataSettings.FileModifiedDate + ResourceStrings.AlternateFailedSeparator() + syncSettings.MetadataSettings.AlternateFileModifiedDate + ResourceStrings.AlternateFailedSuffix());
                        }
                        else
                            msgModifiedDateFormat += ResourceStrings.NoAlternateDateConfigured();
                    }
                    // The modified-date message is accumulated after the created-date one, so both
                    // can appear for one item.
                    metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, msgModifiedDateFormat);
                    HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
                    if (e.GetSettings().IsHistoryDetailsEnabled())
                    {
                        HistoryField historyDetailsModifiedDate = historyDetails.GetFields().GetField(ResourceStrings.ModifiedDateField());
                        // A MinValue action date selects the resolved fileModifiedDate. Otherwise
                        // the item's own modified date is written.
                        if (actionModifiedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            historyDetails.SetDateTimeKind(DateTimeKind.Unspecified);
                            e.SetHistoryValue(historyDetailsModifiedDate, fileModifiedDate.ToString(ResourceStrings.HistoryDateFormat()));
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                            // This ends the method early. Nothing follows the modified block, so
                            // the only effect is skipping the Utc write below.
                            return;
                        }
                        historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                        e.SetHistoryValue(historyDetailsModifiedDate, actionModifiedDate.ToString(ResourceStrings.HistoryDateFormat()));
                    }
                }
            }
            else
            {
                metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, ErrMsg);
                HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
            }
        }
        /// <summary>
        /// Folder overload: the same pipeline, using the folder settings and fields. The alternate
        /// fallback runs only for a sync operation with sync settings present, and history values
        /// go through the item's history entry.
        /// </summary>
        private void UpdateSystemDates(FolderSyncItem e)
        {
            string ErrMsg = "";
            // The false argument selects validation of the folder settings. A non-empty result
            // skips both dates and is recorded in the else branch.
            ErrMsg = ValidateMetadataSettings(false);
            if (ErrMsg == "")
            {
                // Is 'Created date' import option enabled?
                if (config.Metadata.ImportFolderCreatedDate)
                {
                    string getFolderCreatedDateSource = "";
                    string msgCreatedDateFormat = "";
                    string msgCreatedDateFormatAlt = String.Empty;
                    // On Action type, set the 'Created date'
                    SystemDateUpdateOptions option = config.Metadata.FolderCreatedDateOptions;
                    switch (option)
                    {
                        // The run time at this line becomes the folder's created date.
                        case SystemDateUpdateOptions.UpdationTime:
                            folderCreatedDate = DateTime.Now;// Update date with the run time
                            break;
                        case SystemDateUpdateOptions.MinDate:
                            folderCreatedDate = DateTime.MinValue;
                            try
                            {
                                // The configured folder date text is parsed with the current
                                // culture. On failure the catch substitutes the run time.
                                folderCreatedDate = DateTime.Parse(config.Metadata.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                msgCreatedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + config.Metadata.FolderCreatedDate + ResourceStrings.InvalidDateSuffix();
                                folderCreatedDate = DateTime.Now;// Update date with the run time
                            }

                            break;
                        case SystemDateUpdateOptions.Column:
                            // Unlike the other Column cases, the preset here is MinValue. With no
                            // source row, folderCreatedDate stays MinValue and no message is
                            // raised, so no fallback runs.
                            folderCreatedDate = DateTime.MinValue;
                            if (sourceRow != null)
                            {
                                if (sourceTable.Columns.Contains(config.Metadata.FolderCreatedDate))
                                    getFolderCreatedDateSource = sourceRow[config.Metadata.FolderCreatedDate].ToString();
                                else
                                {
                                    // A missing column substitutes the current time as text and
                                    // records a column-not-found message.
                                    getFolderCreatedDateSource = DateTime.Now.ToString();
                                    msgCreatedDateFormat = ResourceStrings.ColumnNotFoundPrefix() + config.Metadata.FolderCreatedDate + ResourceStrings.ColumnNotFoundSuffix();
                                }
                                String dateFormat = config.Lookup.DateFormat + ResourceStrings.Separator() + config.Lookup.TimeFormat;
                                try
                                {
                                    // An empty trimmed pattern means a free current-culture parse.
                                    // Otherwise an exact invariant-culture match is required.
                                    if (dateFormat.Trim() == "")
                                        folderCreatedDate = DateTime.Parse(getFolderCreatedDateSource, System.Globalization.CultureInfo.CurrentCulture);
                                    else
                                        folderCreatedDate = DateTime.ParseExact(getFolderCreatedDateSource, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                                catch (Exception ex)
                                {
                                    msgCreatedDateFormat = ResourceStrings.ColumnDateParseErrorPrefix() + config.Metadata.FolderCreatedDate + ResourceStrings.ColumnDateParseErrorReason() + ex.Message + ResourceStrings.Separator() + ValueFormatter.Format(getFolderCreatedDateSource);
                                    // After a failed parse the folder created date becomes the run
                                    // time, and the message carries the reason and the formatted
                                    // cell value.
                                    folderCreatedDate = DateTime.Now;// Update date with the run time
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentDateTime: // Update the Created date with the document action date/time.
                            String value = "";
                            try
                            {
                                // The sync item's created date is kept in folderActionCreatedDate,
                                // leaving folderCreatedDate unchanged.
                                folderActionCreatedDate = e.GetCreatedDate();
                            }
                            catch (Exception ex)
                            {
                                msgCreatedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + value + ResourceStrings.InvalidDateSuffix();
                                // A failed lookup sets folderActionCreatedDate to MinValue, so the
                                // history step writes folderCreatedDate instead.
                                folderActionCreatedDate = DateTime.MinValue;
                            }
                            break;
                        default:
                            msgCreatedDateFormat = ResourceStrings.UnknownOptionPrefix() + config.Metadata.FolderCreatedDateOptions.ToString() + ResourceStrings.CreatedDateOptionSuffix();
                            break;
                    }
                    if (!String.IsNullOrEmpty(msgCreatedDateFormat))
                    {
                        // The alternate fallback needs both sync settings and a sync operation. In
                        // any other case the error message goes forward unchanged, with no
                        // alternate and no extra note.
                        if ((syncSettings != null) && (operationType == ResourceStrings.SyncOperation()))
                        {
                            // The NoAlternateDate marker is compared case-insensitively, just as
                            // in the file path.
                            if (!String.Equals(syncSettings.MetadataSettings.AlternateFolderCreatedDate, ResourceStrings.NoAlternateDate(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                try
                                {
                                    folderCreatedDate = DateTime.Parse(syncSettings.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                catch (Exception ex)
                                {
                                    msgCreatedDateFormatAlt = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + syncSettings.MetadataSettings.AlternateFolderCreatedDate + ResourceStrings.InvalidDateSuffix();
                                }
                                // A parsed alternate appends an applied note. A failed one
                                // replaces the message with one naming the primary and alternate
                                // values.
                                if (String.IsNullOrEmpty(msgCreatedDateFormatAlt))
                                    msgCreatedDateFormat += (ResourceStrings.AlternateDateAppliedPrefix() + syncSettings.MetadataSettings.AlternateFolderCreatedDate + ResourceStrings.AlternateDateAppliedSuffix());
                                else
                                    msgCreatedDateFormat = (ResourceStrings.CreatedDateAlternateFailedPrefix() + syncSettings.MetadataSettings.FolderCreatedDate + ResourceStrings.AlternateFailedSeparator() + syncSettings.MetadataSettings.AlternateFolderCreatedDate + ResourceStrings.AlternateFailedSuffix());
                            }
                            else
                                msgCreatedDateFormat += ResourceStrings.NoAlternateDateConfigured();
                        }
                    }
                    // The folder message joins the same accumulated metadataValidationMsg used for
                    // files.
                    metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, msgCreatedDateFormat);
                    HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
                    // The history write is gated on the folder item's settings and goes through
                    // its history entry.
                    if (e.GetSettings().IsHistoryDetailsEnabled())
                    {
                        HistoryField historyDetailsCreatedDate = historyDetails.GetFields().GetField(ResourceStrings.CreatedDateField());
                        // MinValue means no usable action date, so the resolved folderCreatedDate
                        // is written with the kind set to Unspecified for this one write only.
                        if (folderActionCreatedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            historyDetails.SetDateTimeKind(DateTimeKind.Unspecified);
                            e.GetHistoryEntry().SetHistoryValue(historyDetailsCreatedDate, folderCreatedDate.ToString(ResourceStrings.HistoryDateFormat()));
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                        }
                        else
                        {
                            // The action date is written with the kind set to Utc.
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                            e.GetHistoryEntry().SetHistoryValue(historyDetailsCreatedDate, folderActionCreatedDate.ToString(ResourceStrings.HistoryDateFormat()));
                        }
                    }
                }
                // Is 'Last modified date' import option enabled?
                if (config.Metadata.ImportFolderModifiedDate)
                {
                    string getFolderModifiedDateSource = "";
                    string msgModifiedDateFormat = "";
                    string msgModifiedDateFormatAlt = string.Empty;
                    // The folder modified date follows the same option cases as the created date.
                    switch (config.Metadata.FolderModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.UpdationTime:
                            folderModifiedDate = DateTime.Now;// Update date with the run time
                            break;
                        case SystemDateUpdateOptions.MinDate:
                            folderModifiedDate = DateTime.MinValue;
                            try
                            {
                                folderModifiedDate = DateTime.Parse(config.Metadata.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                msgModifiedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + config.Metadata.FolderModifiedDate + ResourceStrings.InvalidDateSuffix();
                                folderModifiedDate = DateTime.Now;// Update date with the run time
                            }

                            break;
                        case SystemDateUpdateOptions.Column:
                            // Preset to now, so a missing source row yields the run time.
                            folderModifiedDate = DateTime.Now;// Update date with the run time
                            if (sourceRow != null)
                            {
                                if (sourceTable.Columns.Contains(config.Metadata.FolderModifiedDate))
                                    getFolderModifiedDateSource = sourceRow[config.Metadata.FolderModifiedDate].ToString();
                                else
                                {
                                    // The current time as text stands in for a missing column, and
                                    // the message notes the absence.
                                    getFolderModifiedDateSource = DateTime.Now.ToString();
                                    msgModifiedDateFormat = ResourceStrings.ColumnNotFoundPrefix() + config.Metadata.FolderModifiedDate + ResourceStrings.ColumnNotFoundSuffix();
                                }
                                String dateFormat = config.Lookup.DateFormat + ResourceStrings.Separator() + config.Lookup.TimeFormat;
                                try
                                {
                                    if (dateFormat.Trim() == "")
                                        folderModifiedDate = DateTime.Parse(getFolderModifiedDateSource, System.Globalization.CultureInfo.CurrentCulture);
                                    else
                                        folderModifiedDate = DateTime.ParseExact(getFolderModifiedDateSource, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                }
                                catch (Exception ex)
                                {
                                    msgModifiedDateFormat = ResourceStrings.ColumnDateParseErrorPrefix() + config.Metadata.FolderModifiedDate + ResourceStrings.ColumnDateParseErrorReason() + ex.Message + ResourceStrings.Separator() + ValueFormatter.Format(getFolderModifiedDateSource);
                                    // After a failed column parse the folder modified date is
                                    // MinValue, not the run time as in the other Column cases.
                                    folderModifiedDate = DateTime.MinValue;
                                }
                            }
                            break;
                        case SystemDateUpdateOptions.CurrentDateTime: // Update the Last modified date with the document action date/time.
                            String value = "";
                            try
                            {
                                // The sync item's modified date is kept in
                                // folderActionModifiedDate, and folderModifiedDate is not assigned
                                // on success.
                                folderActionModifiedDate = e.GetModifiedDate();
                            }
                            catch (Exception ex)
                            {
                                msgModifiedDateFormat = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + value + ResourceStrings.InvalidDateSuffix();
                                folderModifiedDate = DateTime.MinValue;
                            }
                            break;
                        default:
                            // An unknown option is reported by name and leaves the folder dates
                            // unchanged.
                            msgModifiedDateFormat = ResourceStrings.UnknownOptionPrefix() + config.Metadata.FolderModifiedDateOptions.ToString() + ResourceStrings.ModifiedDateOptionSuffix();
                            break;
                    }
                    if (!String.IsNullOrEmpty(msgModifiedDateFormat))
                    {
                        // The fallback for the modified date has the same guard: sync settings
                        // present and a sync operation.
                        if ((syncSettings != null) && (operationType == ResourceStrings.SyncOperation()))
                        {
                            if (!String.Equals(syncSettings.MetadataSettings.AlternateFolderModifiedDate, ResourceStrings.NoAlternateDate(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                try
                                {
                                    // A successful alternate parse overwrites whatever
                                    // folderModifiedDate the switch produced.
                                    folderModifiedDate = DateTime.Parse(syncSettings.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                }
                                catch (Exception ex)
                                {
                                    msgModifiedDateFormatAlt = ResourceStrings.InvalidDatePrefix() + ex.Message + ResourceStrings.InvalidDateValueLabel() + syncSettings.MetadataSettings.AlternateFolderModifiedDate + ResourceStrings.InvalidDateSuffix();
                                }
                                // On success the applied note is appended. Otherwise the message
                                // is replaced by one naming the primary and alternate values.
                                if (String.IsNullOrEmpty(msgModifiedDateFormatAlt))
                                    msgModifiedDateFormat += (ResourceStrings.AlternateDateAppliedPrefix() + syncSettings.MetadataSettings.AlternateFolderModifiedDate + ResourceStrings.AlternateDateAppliedSuffix());
                                else
                                    msgModifiedDateFormat = (ResourceStrings.CreatedDateAlternateFailedPrefix() + syncSettings.MetadataSettings.FolderModifiedDate + ResourceStrings.AlternateFailedSeparator() + syncSettings.MetadataSettings.AlternateFolderModifiedDate + ResourceStrings.AlternateFailedSuffix());
                            }
                            else
                                msgModifiedDateFormat += ResourceStrings.NoAlternateDateConfigured();
                        }
                    }
                    metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, msgModifiedDateFormat);
                    // The error flag again reflects the whole accumulated message, so it stays
                    // true once set.
                    HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
                    if (e.GetSettings().IsHistoryDetailsEnabled())
                    {
                        HistoryField historyDetailsModifiedDate = historyDetails.GetFields().GetField(ResourceStrings.ModifiedDateField());
                        // Without an action date (MinValue), folderModifiedDate is written with
                        // the kind set to Unspecified. Otherwise the action date is written with
                        // the kind set to Utc.
                        if (folderActionModifiedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            historyDetails.SetDateTimeKind(DateTimeKind.Unspecified);
                            e.GetHistoryEntry().SetHistoryValue(historyDetailsModifiedDate, folderModifiedDate.ToString(ResourceStrings.HistoryDateFormat()));
                            historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                            // This leaves the method after restoring Utc. It is the last step, so
                            // only the action-date write is skipped.
                            return;
                        }
                        historyDetails.SetDateTimeKind(DateTimeKind.Utc);
                        e.GetHistoryEntry().SetHistoryValue(historyDetailsModifiedDate, folderActionModifiedDate.ToString(ResourceStrings.HistoryDateFormat()));
                    }
                }
            }
            else
            {
                // A validation failure is recorded like any date error, and no folder date or
                // history value is touched.
                metadataValidationMsg = UpdateMetadataValidationMsg(metadataValidationMsg, ErrMsg);
                HasErrorsDocSync = HasErrorsDocSync || metadataValidationMsg != string.Empty;
            }
        }
    }
}
