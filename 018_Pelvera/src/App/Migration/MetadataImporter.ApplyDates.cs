/*
 * Works out the created, modified and discussion-board last-updated dates for an exported item
 * from the option chosen in ColumnMappingTemplate.MetadataSettings. The options are to leave
 * DateTime.MinValue for the current date, read a system field from row values, parse a date typed
 * into the settings, or parse a cell of matchedRow from tableDt. Each date first passes a
 * BuildFileDateSuffix check, and a non-empty result is reported as a warning instead. If reading
 * fails and a mapping template name is configured, an alternate date or the current-date keyword
 * is tried. Results land in shared instance fields, not return values.
 */
using System;
using System.Globalization;
using Pelvera.XPlica;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Methods

        /// <summary>
        /// Runs two independent passes on shared fields, file created date then file modified date,
        /// each with its own BuildFileDateSuffix check. A warning or failure in the first pass does
        /// not stop the second. Each pass follows the same order: choose a source in the option
        /// switch, try the alternate date if a message appeared, then publish the message. The
        /// created pass writes itemCreated or createdLocalTime and reports through isDraftMode and
        /// ValidationMsg. The modified pass writes itemModified or modifiedLocalTime and reports
        /// through isPublishMode and approvalComment.
        /// </summary>
        private void ApplyFileDates(DocumentFile sceo)
        {
            string validationMessage = "";
            // The arguments (true, true) select the file created-date check. An empty string means
            // the date may be read; any other text skips the date and is reported as a warning in
            // the else branch at the end of this pass.
            validationMessage = BuildFileDateSuffix(true, true);
            if (validationMessage == "")
            {
                // The import flag is tested only after the check passed. When the flag is off,
                // nothing is written and the previous ValidationMsg and isDraftMode stay as they
                // were.
                if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
                {
                    #region File Created Date
                    // DirectSetDateString holds the raw text being parsed.
                    // DirectExtractedDateString collects the problem or outcome message.
                    // directSetOption records whether a fallback supplied the value. An empty
                    // message after the switch means success with nothing to report.
                    string DirectSetDateString = "";
                    string DirectExtractedDateString = "";
                    bool directSetOption = false;

                    switch (ColumnMappingTemplate.MetadataSettings.FileCreatedDateOptions)
                    {
                        // Current date: itemCreated is left at DateTime.MinValue and no message is
                        // set, so the fallback and reporting steps below do nothing for this
                        // option.
                        case SystemDateUpdateOptions.SetToCurrentDate:
                            itemCreated = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.UseFileSystemDatestamp:
                            ColumnDefinition tempRow = null;
                            // The created-date system field is looked up by key. When it exists,
                            // its value is read from the shared rowValues under the key that
                            // TokenEncoder.ValueParser.ToKey builds from the column name.
                            if (ViewCollection.SystemFields.TryGetValue(Strings.FileCreatedDateKey(), out tempRow))
                            {
                                // Both the column definition and its row value must be non-null.
                                // Otherwise nothing is parsed, createdLocalTime keeps its previous
                                // value and no message is produced.
                                if (tempRow != null && rowValues[TokenEncoder.ValueParser.ToKey(tempRow.GetName())] != null)
                                {
                                    try
                                    {
                                        // TryParse writes into createdLocalTime directly and sets
                                        // it to DateTime.MinValue when the text is not a date,
                                        // without producing a message. itemCreated is not touched
                                        // on this path. The catch covers the dictionary lookup and
                                        // ToString inside the try.
                                        DateTime.TryParse(rowValues[TokenEncoder.ValueParser.ToKey(tempRow.GetName())].ToString(), out createdLocalTime);
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        itemCreated = DateTime.MinValue;
                                        directSetOption = false;
                                    }
                                }
                            }
                            else
                            {
                                // No system field for the key: the current itemCreated ticks are
                                // relabelled as UTC without shifting the clock. For example, a
                                // value reading 10:00 with Local kind becomes 10:00 with Utc kind.
                                createdLocalTime = new DateTime(itemCreated.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SetToSpecifiedDate:
                            // itemCreated is reset before parsing and changes again only if
                            // DateTime.Parse succeeds.
                            itemCreated = DateTime.MinValue;
                            //file row date from customer specified value
                            DirectSetDateString = ColumnMappingTemplate.MetadataSettings.FileCreatedDate;
                            try
                            {
                                // The specified text is parsed with the current culture, so day
                                // and month order follow the machine's regional settings. Null or
                                // unparsable text throws and goes to the catch.
                                itemCreated = DateTime.Parse(DirectSetDateString, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                // The message names the configured value and the exception text.
                                // itemCreated is pinned to MinValue, and the alternate-date step
                                // below gets a chance to replace it.
                                DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                itemCreated = DateTime.MinValue;
                                directSetOption = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromFile:
                            // Reading from the source needs matchedRow. When matchedRow is null,
                            // the message asks for a mapping and itemCreated stays at this
                            // MinValue.
                            itemCreated = DateTime.MinValue;
                            //Get From File
                            if (matchedRow != null)
                            {
                                // In this option the FileCreatedDate setting holds a source column
                                // name, not a date. Columns.Contains checks tableDt's schema
                                // before matchedRow is indexed by that name.
                                if (tableDt.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileCreatedDate))//Find the Source Column
                                {//Retrieve Value
                                    // A null cell comes back from the DataRow indexer as DBNull,
                                    // whose ToString gives an empty string; that then fails to
                                    // parse and takes the catch.
                                    DirectSetDateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FileCreatedDate].ToString();
                                    // The expected pattern is the date format, the separator and
                                    // the time format joined together. With a date format
                                    // yyyy-MM-dd, a space separator and a time format HH:mm, the
                                    // cell must hold a four-digit year, month, day, a space, hours
                                    // and minutes, and nothing else.
                                    string dateFormats = string.Concat(ExportConfig.Lookup.DateFormat, Strings.Separator(), ExportConfig.Lookup.TimeFormat);
                                    try
                                    {
                                        // Only a blank combined pattern falls back to a lenient
                                        // current-culture parse. Any other pattern uses ParseExact
                                        // with the invariant culture, which throws FormatException
                                        // if the cell differs from the pattern, even by extra
                                        // seconds.
                                        if (dateFormats.Trim() == "")
                                        {
                                            itemCreated = DateTime.Parse(DirectSetDateString, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            itemCreated = DateTime.ParseExact(DirectSetDateString, (dateFormats.Trim()), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // The same message shape as the specified-date failure, so
                                        // both options read alike in ValidationMsg.
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        itemCreated = DateTime.MinValue;
                                        directSetOption = false;
                                    }
                                }
                                else
                                {
                                    // The column named in the settings is absent from tableDt. The
                                    // message names it, and itemCreated stays at MinValue.
                                    DirectExtractedDateString = string.Concat(Strings.UnableToLocate(), ColumnMappingTemplate.MetadataSettings.FileCreatedDate, Strings.ColumnNotFoundInSource());
                                }
                            }
                            else
                            {
                                // There is no matched source row for this item, so the
                                // mapping-required text becomes the message.
                                DirectExtractedDateString = Strings.FileCreatedMappingRequired();
                            }
                            break;
                    }

                    // The fallback runs only when a message exists and ExportConfig.Lookup has a
                    // non-empty template name. The current-date option never reaches it because it
                    // sets no message. An empty template name leaves the original error as the
                    // final warning.
                    if (!string.IsNullOrEmpty(DirectExtractedDateString) && (ColumnMappingTemplate != null)
                        && (ExportConfig.Lookup.ColumnMappingTemplate != string.Empty))
                    {
                        // The alternate setting is compared with the current-date keyword ignoring
                        // case, using invariant rules. Any other value is treated as a date string
                        // to parse.
                        if (!String.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate,
                            Strings.CurrentDateKeyword(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // A successful alternate parse replaces itemCreated, and the
                                // message now only reports which alternate date was used.
                                // directSetOption set to true makes the final step clear
                                // isDraftMode instead of raising a warning.
                                itemCreated = DateTime.Parse
                                    (ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                directSetOption = true;
                                DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(),
                                    ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate, Strings.AlternateCreatedDateSuffix());
                            }
                            catch (Exception ex)
                            {
                                // A bad alternate date leaves itemCreated at MinValue. The
                                // original error is replaced by one about the alternate value,
                                // which is then reported as a warning.
                                directSetOption = false;
                                DirectExtractedDateString = string.Concat(Strings.InvalidAlternateDate(), ex.Message,
                                    Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate,
                                    Strings.AlternateDateErrorSuffix());
                            }
                        }
                        else
                        {
                            // Keyword path: itemCreated is not changed here, so it keeps the
                            // MinValue every message-producing branch left. The message shows
                            // DateTime.Now formatted with the current culture.
                            DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), DateTime.Now.ToString(),
                                Strings.AlternateCreatedDateSuffix());
                            directSetOption = true;
                        }
                    }

                    // Publishing: a rescued date clears isDraftMode and stores the plain message
                    // in ValidationMsg. Otherwise isDraftMode is set and CombineMessage prefixes
                    // the created-date warning. An empty message leaves both fields untouched.
                    if (!string.IsNullOrEmpty(DirectExtractedDateString))
                    {
                        if (directSetOption == true)
                        {
                            isDraftMode = false;
                            ValidationMsg = DirectExtractedDateString;
                        }
                        else
                        {
                            isDraftMode = true;
                            ValidationMsg = CombineMessage(Strings.FileCreatedDateWarning(), DirectExtractedDateString);
                        }
                    }
                    #endregion
                }
            }
            else
            {
                // The check failed, so the created date is not read at all. Its text is reported
                // as a warning, with isDraftMode set.
                isDraftMode = true;
                ValidationMsg = CombineMessage(Strings.FileCreatedDateWarning(), validationMessage);
            }
            // The modified-date pass runs whatever the created-date pass did. The arguments (true,
            // false) give its own check.
            validationMessage = BuildFileDateSuffix(true, false);
            if (validationMessage == "")
            {
                // Same flow as the created-date pass, but results go to itemModified and
                // modifiedLocalTime. Messages go to isPublishMode and approvalComment, so the two
                // passes never overwrite each other's report.
                if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
                {
                    #region File modified date
                    string DirectSetDateString = "";
                    string DirectExtractedDateString = "";
                    bool DirectSetOption = false;

                    switch (ColumnMappingTemplate.MetadataSettings.FileModifiedDateOptions)
                    {
                        // Current date: itemModified stays at DateTime.MinValue with no message,
                        // which skips fallback and reporting.
                        case SystemDateUpdateOptions.SetToCurrentDate:
                            itemModified = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.UseFileSystemDatestamp:
                            ColumnDefinition tempRow = null;
                            // Looks up the modified-date system field; its value is again taken
                            // from the shared rowValues, keyed through ToKey.
                            if (ViewCollection.SystemFields.TryGetValue(Strings.FileModifiedDateKey(), out tempRow))
                            {
                                if (tempRow != null && rowValues[TokenEncoder.ValueParser.ToKey(tempRow.GetName())] != null)
                                {
                                    try
                                    {
                                        // A value that is not a date leaves modifiedLocalTime at
                                        // DateTime.MinValue with no message. itemModified keeps
                                        // its previous value on this path.
                                        DateTime.TryParse(rowValues[TokenEncoder.ValueParser.ToKey(tempRow.GetName())].ToString(), out modifiedLocalTime);
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        itemModified = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                            }
                            else
                            {
                                // Without the system field, itemModified's ticks are copied with
                                // Utc kind. Only the Kind label changes; the clock reading is not
                                // converted.
                                modifiedLocalTime = new DateTime(itemModified.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SetToSpecifiedDate:
                            itemModified = DateTime.MinValue;
                            //file row date from customer specified value
                            DirectSetDateString = ColumnMappingTemplate.MetadataSettings.FileModifiedDate;
                            try
                            {
                                // The specified modified date is parsed with the current culture.
                                // A failure throws into the catch, which records the error and
                                // resets itemModified.
                                itemModified = DateTime.Parse(DirectSetDateString, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                itemModified = DateTime.MinValue;
                                DirectSetOption = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromFile:
                            // Reset before the source lookup, so every exit from this option
                            // without a successful parse leaves MinValue.
                            itemModified = DateTime.MinValue;
                            //Get From File
                            if (matchedRow != null)
                            {
                                // FileModifiedDate names a source column here. It must exist in
                                // tableDt before matchedRow is read.
                                if (tableDt.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileModifiedDate))//Find the Source Column
                                {//Retrieve Value
                                    DirectSetDateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FileModifiedDate].ToString();
                                    // If both configured formats are empty, the pattern is just
                                    // the separator. It counts as blank, and so falls back to
                                    // current-culture parsing, only if the separator itself is
                                    // whitespace.
                                    string dateFormats = string.Concat(ExportConfig.Lookup.DateFormat, Strings.Separator(), ExportConfig.Lookup.TimeFormat);
                                    try
                                    {
                                        if (dateFormats.Trim() == "")
                                        {
                                            itemModified = DateTime.Parse(DirectSetDateString, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            // Exact parse with the invariant culture, so month and
                                            // day names in the pattern must be in invariant form,
                                            // whatever the machine's culture.
                                            itemModified = DateTime.ParseExact(DirectSetDateString, (dateFormats.Trim()), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FileModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        itemModified = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                                else
                                {
                                    // The configured column is missing from the source table, so
                                    // this text becomes the message and the fallback may follow.
                                    DirectExtractedDateString = string.Concat(Strings.UnableToLocate(), ColumnMappingTemplate.MetadataSettings.FileModifiedDate, Strings.ColumnNotFoundInSource());
                                }
                            }
                            else
                            {
                                // No matched row, so the modified-date mapping-required text is
                                // the message.
                                DirectExtractedDateString = Strings.FileModifiedMappingRequired();
                            }
                            break;
                    }

                    // Same fallback condition as for the created date: a message exists and a
                    // template name is configured.
                    if (!string.IsNullOrEmpty(DirectExtractedDateString) && (ColumnMappingTemplate != null) && (ExportConfig.Lookup.ColumnMappingTemplate != string.Empty))
                    {
                        if (!String.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate,
                            Strings.CurrentDateKeyword(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // A successful alternate parse replaces itemModified, and the
                                // option flag turns the result into a plain note instead of a
                                // warning.
                                itemModified = DateTime.Parse(ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                DirectSetOption = true;
                                DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate, Strings.AlternateModifiedDateSuffix());
                            }
                            catch (Exception ex)
                            {
                                // A failed alternate parse keeps itemModified at MinValue and
                                // replaces the message with the alternate-date error.
                                DirectSetOption = false;
                                DirectExtractedDateString = string.Concat(Strings.InvalidAlternateModifiedDate(), ex.Message, Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate, Strings.AlternateModifiedDateErrorSuffix());
                            }
                        }
                        else
                        {
                            // Keyword path: itemModified stays at MinValue, and only the message
                            // shows the current local time.
                            DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), DateTime.Now.ToString(), Strings.CurrentModifiedDateSuffix());
                            DirectSetOption = true;
                        }
                    }

                    // The outcome goes to approvalComment. A rescued date clears isPublishMode; an
                    // unrescued one sets it and adds the modified-date warning prefix.
                    if (!string.IsNullOrEmpty(DirectExtractedDateString))
                    {
                        if (DirectSetOption == true)
                        {
                            isPublishMode = false;
                            approvalComment = DirectExtractedDateString;
                        }
                        else
                        {
                            isPublishMode = true;
                            approvalComment = CombineMessage(Strings.ModifiedDateWarning(), DirectExtractedDateString);
                        }
                    }
                    #endregion
                }
            }
            else
            {
                // The modified-date check failed: the date is skipped, and the check's text is
                // reported with isPublishMode set.
                isPublishMode = true;
                approvalComment = CombineMessage(Strings.ModifiedDateWarning(), validationMessage);
            }
        }

        /// <summary>
        /// Same two-pass flow as ApplyFileDates, for a folder: created date, then modified date.
        /// System-field values come from folder.GetRowValues(). The no-system-field fallback reads
        /// the folder's own date. Dates parsed from text are converted to UTC when sceo's parent
        /// list meets a server version and authentication mode condition. Messages use the same
        /// fields as the file passes.
        /// </summary>
        private void ApplyFolderDates(ExportItem sceo, ExportItem folder)
        {
            #region File created date

            string validationMessage = "";
            // The arguments (false, true) select the folder created-date check.
            // ApplyBoardUpdatedDate uses the same arguments.
            validationMessage = BuildFileDateSuffix(false, true);
            // Declared at method scope and shared by both folder passes. Each GetFromFile branch
            // reassigns it before use.
            string dateFormats = "";
            if (validationMessage == "")
            {
                // When folder created-date import is off, nothing in this pass writes to the
                // shared fields.
                if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedDate)
                {
                    string DirectSetDateString = "";
                    string DirectExtractedDateString = "";
                    bool DirectSetOption = false;

                    switch (ColumnMappingTemplate.MetadataSettings.FolderCreatedDateOptions)
                    {
                        case SystemDateUpdateOptions.SetToCurrentDate:
                            // Current date: folderCreatedDate stays at DateTime.MinValue and no
                            // message is made.
                            folderCreatedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.UseFileSystemDatestamp:

                            ColumnDefinition tempRow = null;
                            // The folder created-date system field is looked up by key, as for
                            // files.
                            if (ViewCollection.SystemFields.TryGetValue(Strings.FolderCreatedDateKey(), out tempRow))
                            {
                                // Row values come from the folder argument, not the shared
                                // rowValues. GetRowValues is called once for the null test and
                                // again to read.
                                if (tempRow != null && folder.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())] != null)
                                {
                                    try
                                    {
                                        // A value that is not a date leaves folderCreatedLocalTime
                                        // at DateTime.MinValue without a message.
                                        // folderCreatedDate is not changed on this path.
                                        DateTime.TryParse(folder.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())].ToString(), out folderCreatedLocalTime);
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        folderCreatedDate = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }

                                }
                            }
                            else
                            {
                                // No system field: folderCreatedDate takes the folder's own
                                // created date, and the local-time field gets the same ticks
                                // labelled Utc with no shift.
                                folderCreatedDate = folder.GetCreatedDate();
                                folderCreatedLocalTime = new DateTime(folderCreatedDate.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SetToSpecifiedDate:
                            // Reset before parsing the specified folder date, so a failure leaves
                            // MinValue.
                            folderCreatedDate = DateTime.MinValue;
                            DirectSetDateString = ColumnMappingTemplate.MetadataSettings.FolderCreatedDate;
                            try
                            {
                                // Parsed with the current culture. The result normally has
                                // Unspecified kind, which matters for the conversion below.
                                folderCreatedDate = DateTime.Parse(DirectSetDateString, CultureInfo.CurrentCulture);
                                // ToUniversalTime is applied only when the parent list's server
                                // version, cast to int, is above 1 and its authentication mode is
                                // not 1. An Unspecified value is treated as local, so on a machine
                                // at UTC+2 an entry of 10:00 becomes 08:00 Utc.
                                if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                {
                                    folderCreatedDate = folderCreatedDate.ToUniversalTime();
                                }
                            }
                            catch (Exception ex)
                            {
                                // Catches both parse failures and exceptions from the server
                                // lookups in the try, and reports either one as an invalid date.
                                DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                folderCreatedDate = DateTime.MinValue;
                                DirectSetOption = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromFile:
                            // The Get-from-file option resets the folder created date to MinValue
                            // before looking at the source row.
                            folderCreatedDate = DateTime.MinValue;
                            //Get From File

                            if (matchedRow != null)
                            {
                                // FolderCreatedDate is used as a source column name for this
                                // option.
                                if (tableDt.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FolderCreatedDate))//Find the Source Column
                                {//Retrieve Value
                                    // The cell text is kept in DirectSetDateString so the catch
                                    // can quote it.
                                    DirectSetDateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FolderCreatedDate].ToString();
                                    // Reassigns the shared dateFormats from the configured date
                                    // and time formats.
                                    dateFormats = string.Concat(ExportConfig.Lookup.DateFormat, Strings.Separator(), ExportConfig.Lookup.TimeFormat);
                                    try
                                    {
                                        // A blank pattern uses a lenient current-culture parse.
                                        // Otherwise ParseExact with the invariant culture.
                                        if (dateFormats.Trim() == "")
                                        {
                                            folderCreatedDate = DateTime.Parse(DirectSetDateString, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            folderCreatedDate = DateTime.ParseExact(DirectSetDateString, (dateFormats.Trim()), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                        // The UTC conversion sits inside the try after parsing. So
                                        // an exception while walking
                                        // sceo.GetParentList().GetSite() also ends in the catch
                                        // and resets folderCreatedDate.
                                        if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                        {
                                            folderCreatedDate = folderCreatedDate.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderCreatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        folderCreatedDate = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                                else
                                {
                                    // A missing column uses the folder-specific not-found text.
                                    DirectExtractedDateString = string.Concat(Strings.UnableToLocate(), ColumnMappingTemplate.MetadataSettings.FolderCreatedDate, Strings.FolderColumnNotFoundInSource());
                                }
                            }
                            else
                            {
                                // Without a matched row, the folder mapping-required text is the
                                // message.
                                DirectExtractedDateString = Strings.FolderDateMappingRequired();
                            }
                            break;
                    }


                    // The folder fallback mirrors the file one. An alternate date that parses is
                    // also converted to UTC under the same server condition.
                    if (DirectExtractedDateString != string.Empty && (ColumnMappingTemplate != null) && (ExportConfig.Lookup.ColumnMappingTemplate != string.Empty))
                    {
                        string DirectDateToAlternate;
                        if (!String.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedDate,
                            Strings.CurrentDateKeyword(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // DirectDateToAlternate holds the alternate text so that the parse and
                            // the conversion work on one value.
                            DirectDateToAlternate = ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedDate;
                            try
                            {
                                folderCreatedDate = DateTime.Parse(DirectDateToAlternate, CultureInfo.CurrentCulture);
                                // The same version and authentication test as for the primary
                                // value, so primary and alternate dates end up in the same kind.
                                if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                {
                                    folderCreatedDate = folderCreatedDate.ToUniversalTime();
                                }
                                DirectSetOption = true;
                                // After a successful alternate, the message reports the folder
                                // alternate date, and the option flag makes it a plain note.
                                DirectExtractedDateString = string.Concat(Strings.FolderAlternateDatePrefix(), ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedDate, Strings.AlternateCreatedDateSuffix());
                            }
                            catch (Exception ex)
                            {
                                DirectSetOption = false;
                                // A bad alternate keeps folderCreatedDate at MinValue and reports
                                // the alternate error as a warning.
                                DirectExtractedDateString = string.Concat(Strings.InvalidAlternateDate(), ex.Message, Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedDate, Strings.AlternateModifiedDateErrorSuffix());
                            }
                        }
                        else
                        {
                            // Keyword path: folderCreatedDate stays at MinValue, with no UTC
                            // conversion. The message records DateTime.Now.
                            DirectSetOption = true;
                            DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), DateTime.Now.ToString(), Strings.AlternateCreatedDateSuffix());
                        }
                    }

                    // Writes the same ValidationMsg and isDraftMode fields as the file
                    // created-date pass. When a message is produced, it replaces whatever an
                    // earlier call stored there.
                    if (DirectExtractedDateString != string.Empty)
                    {
                        if (DirectSetOption == true)
                        {
                            isDraftMode = false;
                            ValidationMsg = DirectExtractedDateString;
                        }
                        else
                        {
                            // An unrescued problem sets isDraftMode and adds the folder
                            // created-date warning prefix.
                            isDraftMode = true;
                            ValidationMsg = CombineMessage(Strings.FolderCreatedDateWarning(), DirectExtractedDateString);
                        }
                    }
                }
            }
            else
            {
                // The folder created-date check failed. The text is reported with the file
                // created-date warning prefix and isDraftMode set.
                isDraftMode = true;
                ValidationMsg = CombineMessage(Strings.FileCreatedDateWarning(), validationMessage);
            }

            // The arguments (false, false) select the folder modified-date check. The pass runs
            // whatever the created pass did.
            validationMessage = BuildFileDateSuffix(false, false);
            if (validationMessage == "")
            {
                // Same flow as the folder created-date pass, writing folderModifiedDate and
                // folderModifiedLocalTime and reporting through approvalComment.
                if (ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedDate)
                {
                    string DirectSetDateString = "";
                    string DirectExtractedDateString = "";
                    bool DirectSetOption = false;

                    switch (ColumnMappingTemplate.MetadataSettings.FolderModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.SetToCurrentDate:
                            // Current date: folderModifiedDate stays at DateTime.MinValue with no
                            // message.
                            folderModifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.UseFileSystemDatestamp:
                            ColumnDefinition tempRow = null;
                            if (ViewCollection.SystemFields.TryGetValue(Strings.FolderModifiedDateKey(), out tempRow))
                            {
                                // Reads the system field's value from the folder's row values.
                                // Both the definition and the value must be non-null.
                                if (tempRow != null && folder.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())] != null)
                                {
                                    try
                                    {
                                        // A value that is not a date leaves
                                        // folderModifiedLocalTime at DateTime.MinValue, and
                                        // folderModifiedDate keeps its previous value.
                                        DateTime.TryParse(folder.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())].ToString(), out folderModifiedLocalTime);
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        folderModifiedDate = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                            }
                            else
                            {
                                // No system field: the folder's own modified date is used, and its
                                // ticks are copied to the local-time field with Utc kind.
                                folderModifiedDate = folder.GetModifiedDate();
                                folderModifiedLocalTime = new DateTime(folderModifiedDate.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SetToSpecifiedDate:
                            // Reset before parsing the specified modified date, so a failed parse
                            // leaves MinValue.
                            folderModifiedDate = DateTime.MinValue;
                            DirectSetDateString = ColumnMappingTemplate.MetadataSettings.FolderModifiedDate;
                            try
                            {
                                folderModifiedDate = DateTime.Parse(DirectSetDateString, CultureInfo.CurrentCulture);
                                // Converts to UTC under the same version and authentication
                                // condition as the created date.
                                if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                {
                                    folderModifiedDate = folderModifiedDate.ToUniversalTime();
                                }
                            }
                            catch (Exception ex)
                            {
                                DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                folderModifiedDate = DateTime.MinValue;
                                DirectSetOption = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromFile:
                            // The Get-from-file option starts again from MinValue before looking
                            // at the source row.
                            folderModifiedDate = DateTime.MinValue;

                            if (matchedRow != null)
                            {
                                // FolderModifiedDate names the source column here. It must exist
                                // in tableDt.
                                if (tableDt.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FolderModifiedDate))//Find the Source Column
                                {//Retrieve Value
                                    DirectSetDateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FolderModifiedDate].ToString();
                                    // Reassigns the shared dateFormats before this pass's exact
                                    // parse.
                                    dateFormats = string.Concat(ExportConfig.Lookup.DateFormat, Strings.Separator(), ExportConfig.Lookup.TimeFormat);

                                    try
                                    {
                                        if (dateFormats.Trim() == "")
                                        {
                                            folderModifiedDate = DateTime.Parse(DirectSetDateString, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            // ParseExact with the invariant culture against the
                                            // combined pattern. Any mismatch throws into the
                                            // catch.
                                            folderModifiedDate = DateTime.ParseExact(DirectSetDateString, (dateFormats.Trim()), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                        // UTC conversion inside the try, as for the created date.
                                        if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                        {
                                            folderModifiedDate = folderModifiedDate.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.FolderModifiedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        folderModifiedDate = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                                else
                                {
                                    // A missing column here uses the general not-found text, not
                                    // the folder-specific one used for the created date.
                                    DirectExtractedDateString = string.Concat(Strings.UnableToLocate(), ColumnMappingTemplate.MetadataSettings.FolderModifiedDate, Strings.ColumnNotFoundInSource());
                                }
                            }
                            else
                            {
                                // No matched row, so the folder mapping-required text becomes the
                                // message.
                                DirectExtractedDateString = Strings.FolderDateMappingRequired();
                            }
                            break;
                    }


                    // The fallback runs only when a message exists and a template name is
                    // configured.
                    if (DirectExtractedDateString != string.Empty && (ColumnMappingTemplate != null) && (ExportConfig.Lookup.ColumnMappingTemplate != string.Empty))
                    {
                        string DirectDateToAlternate;
                        if (!String.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedDate,
                            Strings.CurrentDateKeyword(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            DirectDateToAlternate = ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedDate;
                            try
                            {
                                // A successful alternate parse replaces folderModifiedDate and is
                                // converted to UTC under the server condition.
                                folderModifiedDate = DateTime.Parse(DirectDateToAlternate, CultureInfo.CurrentCulture);
                                if (((int)sceo.GetParentList().GetSite().GetServerInfo().GetServerVersion() > 1) && (sceo.GetParentList().GetAuthenticationMode() != 1))
                                {
                                    folderModifiedDate = folderModifiedDate.ToUniversalTime();
                                }
                                DirectSetOption = true;
                                // The message reports the alternate folder modified date, and the
                                // flag set just above makes it a plain note.
                                DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedDate, Strings.CurrentModifiedDateSuffix());
                            }
                            catch (Exception ex)
                            {
                                DirectSetOption = false;
                                // A failed alternate keeps folderModifiedDate at MinValue and
                                // reports the alternate error.
                                DirectExtractedDateString = string.Concat(Strings.InvalidAlternateDate(), ex.Message, Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedDate, Strings.AlternateModifiedDateErrorSuffix());
                            }
                        }
                        else
                        {
                            // Keyword path: folderModifiedDate stays at MinValue, and only the
                            // message shows the current time.
                            DirectExtractedDateString = string.Concat(Strings.AlternateDatePrefix(), DateTime.Now.ToString(), Strings.CurrentModifiedDateSuffix());
                            DirectSetOption = true;
                        }
                    }

                    // The outcome goes to approvalComment and isPublishMode, shared with the file
                    // modified-date pass.
                    if (DirectExtractedDateString != string.Empty)
                    {
                        if (DirectSetOption == true)
                        {
                            isPublishMode = false;
                            approvalComment = DirectExtractedDateString;
                        }
                        else
                        {
                            isPublishMode = true;
                            approvalComment = CombineMessage(Strings.ModifiedDateWarning(), DirectExtractedDateString);
                        }
                    }
                }
            }
            else
            {
                // The folder modified-date check failed, so its text is reported as a
                // modified-date warning with isPublishMode set.
                isPublishMode = true;
                approvalComment = CombineMessage(Strings.ModifiedDateWarning(), validationMessage);
            }
            #endregion
        }

        /// <summary>
        /// A single pass for a discussion board's last-updated date, using the folder created-date
        /// check. Unlike the file and folder passes, it builds up messages. The fallback appends to
        /// the original error instead of replacing it, and the result is appended to
        /// currentListTitle. IsAnyDiscussionBoardLastUpdatedDateWarning latches true once an
        /// unrescued warning is seen; nothing here resets it.
        /// </summary>
        private void ApplyBoardUpdatedDate(ExportItem sceo)
        {
            #region Discussion Board Last Updated Date

            string validationMessage = "";
            // Reuses the folder created-date check arguments for the board date.
            validationMessage = BuildFileDateSuffix(false, true);
            if (validationMessage == "")
            {
                if (ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    // Left unassigned on purpose; only the Get-from-file option reads it, after
                    // assigning it.
                    string dateFormats;
                    string DirectSetDateString = "";
                    string DirectExtractedDateString = "";
                    bool DirectSetOption = false;
                    switch (ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.SetToCurrentDate:
                            // Current date: the board value is DateTime.MinValue with no message.
                            dicussionBoardLastUpdatedDateValue = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.UseFileSystemDatestamp:
                            ColumnDefinition tempRow = null;
                            if (ViewCollection.SystemFields.TryGetValue(Strings.DiscussionBoardLastUpdatedKey(), out tempRow))
                            {
                                // Row values come from sceo itself. The definition and the value
                                // must both be non-null.
                                if (tempRow != null && sceo.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())] != null)
                                {
                                    try
                                    {
                                        // A value that is not a date sets dicussionBoardLocalTime
                                        // to DateTime.MinValue with no message, and the board
                                        // value is unchanged.
                                        DateTime.TryParse(sceo.GetRowValues()[TokenEncoder.ValueParser.ToKey(tempRow.GetName())].ToString(), out dicussionBoardLocalTime);
                                    }
                                    catch (Exception ex)
                                    {
                                        // This message is built from the column's display name and
                                        // closes with a parenthesis, unlike the other parse-error
                                        // messages.
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), tempRow.GetDisplayName(), Strings.BoardDateParseError(), ex.Message, Strings.CloseParenthesis());
                                        dicussionBoardLastUpdatedDateValue = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                            }
                            else
                            {
                                // No system field: the board's own last-updated date is used. The
                                // local-time field receives the identical value with its Kind
                                // kept, unlike the file and folder branches that relabel it as
                                // Utc.
                                dicussionBoardLastUpdatedDateValue = sceo.GetLastUpdatedDate();
                                dicussionBoardLocalTime = dicussionBoardLastUpdatedDateValue;
                            }
                            break;
                        case SystemDateUpdateOptions.SetToSpecifiedDate:
                            //file row date from customer specified value
                            DirectSetDateString = ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate;
                            try
                            {
                                // No reset before parsing here. Success overwrites the value, and
                                // the catch sets MinValue on failure.
                                dicussionBoardLastUpdatedDateValue = DateTime.Parse(DirectSetDateString, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                dicussionBoardLastUpdatedDateValue = DateTime.MinValue;
                                DirectSetOption = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromFile:
                            // Both the value and the raw text are cleared before the source
                            // lookup.
                            dicussionBoardLastUpdatedDateValue = DateTime.MinValue;
                            DirectSetDateString = "";
                            if (matchedRow != null)
                            {
                                // DiscussionBoardLastUpdatedDate names a source column for this
                                // option.
                                if (tableDt.Columns.Contains(ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate))//Find the Source Column
                                {//Retrieve Value
                                    DirectSetDateString = matchedRow[ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    // The combined pattern is built the same way as for files and
                                    // folders.
                                    dateFormats = string.Concat(ExportConfig.Lookup.DateFormat, Strings.Separator(), ExportConfig.Lookup.TimeFormat);
                                    try
                                    {
                                        if (dateFormats.Trim() == "")
                                        {
                                            dicussionBoardLastUpdatedDateValue = DateTime.Parse(DirectSetDateString, System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            // Exact invariant-culture parse. The board value is
                                            // not converted to UTC.
                                            dicussionBoardLastUpdatedDateValue = DateTime.ParseExact(DirectSetDateString, (dateFormats.Trim()), System.Globalization.CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        DirectExtractedDateString = string.Concat(Strings.OpenQuote(), ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate, Strings.InvalidDateError(), ex.Message, Strings.Separator(), TokenEncoder.FormatHelper.Quote(DirectSetDateString));
                                        dicussionBoardLastUpdatedDateValue = DateTime.MinValue;
                                        DirectSetOption = false;
                                    }
                                }
                                else
                                {
                                    // A missing board column uses the folder-specific not-found
                                    // text.
                                    DirectExtractedDateString = string.Concat(Strings.UnableToLocate(), ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate, Strings.FolderColumnNotFoundInSource());
                                }
                            }
                            else
                            {
                                // No matched row, so the board mapping-required text is the
                                // message.
                                DirectExtractedDateString = Strings.BoardDateMappingRequired();
                            }
                            break;
                    }

                    // Same fallback condition as the other passes: a message exists and a template
                    // name is configured.
                    if (!string.IsNullOrEmpty(DirectExtractedDateString) && (ColumnMappingTemplate != null) && (ExportConfig.Lookup.ColumnMappingTemplate != string.Empty))
                    {
                        if (!String.Equals(ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate,
                            Strings.CurrentDateKeyword(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                dicussionBoardLastUpdatedDateValue = DateTime.Parse(ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                DirectSetOption = true;
                                // Appends to the original error instead of replacing it. The final
                                // text shows both why the source value failed and which alternate
                                // date was used.
                                DirectExtractedDateString = string.Concat(DirectExtractedDateString, Strings.BoardAlternateDatePrefix(), ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, Strings.BoardAlternateDateSuffix());
                            }
                            catch (Exception ex)
                            {
                                DirectSetOption = false;
                                // A failed alternate appends its own error after the original one,
                                // and the warning flag stays false.
                                DirectExtractedDateString = string.Concat(DirectExtractedDateString, Strings.BoardInvalidAlternateDate(), ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, Strings.ErrorSeparator(), ex.Message);
                            }
                        }
                        else
                        {
                            // Keyword path appends a note and counts as rescued. The board value
                            // itself stays at the MinValue left by the switch.
                            DirectExtractedDateString += Strings.BoardCurrentDateUsed();
                            DirectSetOption = true;

                        }
                    }

                    if (!string.IsNullOrEmpty(DirectExtractedDateString))
                    {
                        // Every message, rescued or not, is appended to currentListTitle through
                        // CombineMessage.
                        currentListTitle = CombineMessage(currentListTitle, DirectExtractedDateString);
                        if (!DirectSetOption)
                        {
                            // Only unrescued messages affect the flag. It is combined with its
                            // current value by OR, so a later clean board never clears it.
                            IsAnyDiscussionBoardLastUpdatedDateWarning = (IsAnyDiscussionBoardLastUpdatedDateWarning || currentListTitle != string.Empty);
                        }
                    }
                }
            }
            else
            {
                // The check failed: its text is appended to currentListTitle, and the warning flag
                // latches the same way.
                currentListTitle = CombineMessage(currentListTitle, validationMessage);
                IsAnyDiscussionBoardLastUpdatedDateWarning = (IsAnyDiscussionBoardLastUpdatedDateWarning || currentListTitle != string.Empty);
            }
            #endregion
        }
        #endregion
    }
}
