/*
 * Works out the created and modified dates of discussion boards and files, and the Created By and
 * Modified By users of files and folders, during an import. Each method first calls a suffix
 * builder and goes on only when it returns an empty string; any other string is recorded as the
 * reason the value could not be set. When it goes on, it checks the mapping template's import flag
 * and chooses the value with a switch on the configured option. If that choice produces a warning,
 * it tries the template's alternate value. Nothing is returned: results go into shared fields as a
 * value plus a flag and a message, and the source data is read from the fields matchedRow,
 * sourceRow and fileIntegrationTable.
 */
using System;
using System.Globalization;
using Items;
using Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Private Methods

        /// <summary>
        /// Sets discussionLastUpdatedDate for a discussion board and writes any problem into
        /// currentListTitle. A non-empty result from BuildFileDateSuffix(false, false) skips the
        /// lookup, and that text is logged as the reason. Otherwise the configured option decides
        /// the value, and a failed value may be replaced by the template's alternate.
        /// isWarningExist is raised only when no alternate was accepted.
        /// </summary>
        private void ImportDiscussionBoardDate()
        {
            string resultString = "";
            // Records whether the alternate step rescued a failed value; below it decides whether
            // a logged warning also raises isWarningExist.
            bool isAlternateValue = false;
            // An empty string from BuildFileDateSuffix allows the import; any other string is the
            // reason it is refused and goes to the else branch.
            resultString = BuildFileDateSuffix(false, false);
            if (resultString == string.Empty)
            {
                // With the flag off nothing is set or logged, so discussionLastUpdatedDate keeps
                // whatever value it already had.
                if (ColumnMappingTemplate.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    string dateString = string.Empty;
                    string warningMessage = string.Empty;
                    // Each section either sets discussionLastUpdatedDate or leaves a non-empty
                    // warningMessage; that warning is what starts the alternate lookup after the
                    // switch.
                    switch (ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.AssignMinDate:
                            // MinValue is a chosen value here, not a failure: no warning is
                            // produced, so the alternate is never consulted.
                            discussionLastUpdatedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.GetFromUserProfile:
                            // This section does not change discussionLastUpdatedDate; it copies
                            // the current value into copySPLastUpdatedDate and leaves
                            // warningMessage empty.
                            copySPLastUpdatedDate = discussionLastUpdatedDate;
                            break;
                        case SystemDateUpdateOptions.AssignCurrentDate:
                            // For this option the value is the template's
                            // DiscussionBoardLastUpdatedDate setting string, parsed below, not a
                            // reading of the clock.
                            dateString = ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate;
                            // The format is the date format, a space, then the time format. When
                            // both parts are empty the result is a single space, which the Trim
                            // check below treats as no format at all.
                            string dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                            try
                            {
                                // With no format configured the string is parsed loosely under the
                                // current culture. With a format it must match exactly under the
                                // invariant culture, so a value without the time part fails when
                                // the format includes one.
                                if (dateTimeFormat.Trim() == string.Empty)
                                {
                                    discussionLastUpdatedDate = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    discussionLastUpdatedDate = DateTime.ParseExact(dateString, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                }
                            }
                            catch (Exception exception)
                            {
                                // Any parse exception becomes a warning that quotes the setting
                                // and the exception text, and the date falls back to MinValue so
                                // the alternate step can still replace it.
                                warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate + "] is not a valid Date. " + exception.Message;
                                discussionLastUpdatedDate = DateTime.MinValue;
                                isAlternateValue = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromColumn:
                            // Reset first so that a missing row or column leaves MinValue and not
                            // a date from an earlier item.
                            discussionLastUpdatedDate = DateTime.MinValue;
                            dateString = String.Empty;

                            // A null matchedRow means no row matched, so the
                            // ITEM_TABLE_NO_DATA_WARNING resource text becomes the warning and no
                            // parse is attempted.
                            if (matchedRow != null)
                            {
                                // In this option the setting holds a column name; the cell is read
                                // only when fileIntegrationTable has that column, and otherwise
                                // the warning names the missing column.
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate))
                                {
                                    // The cell is turned into text before parsing, so an empty
                                    // cell gives an empty string that fails both parse calls and
                                    // lands in the catch.
                                    dateString = matchedRow[ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    // Built again because the AssignCurrentDate section's
                                    // assignment does not run on this path, and the variable must
                                    // be assigned before use.
                                    dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                                    try
                                    {
                                        if (dateTimeFormat.Trim() == string.Empty)
                                        {
                                            discussionLastUpdatedDate = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            discussionLastUpdatedDate = DateTime.ParseExact(dateString, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        // Besides the exception text, this warning adds the raw
                                        // cell text after passing it through
                                        // TokenEncoder.FormatHelper.ToText.
                                        warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                        discussionLastUpdatedDate = DateTime.MinValue;
                                        isAlternateValue = false;
                                    }
                                }
                                else
                                {
                                    // The column named by the setting is absent from
                                    // fileIntegrationTable; the date stays at the MinValue set
                                    // above.
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.DiscussionBoardLastUpdatedDate + "] does not exist. ";
                                }
                            }
                            else
                            {
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // The alternate is tried only when there is a warning and ExportConfig.Lookup
                    // names a column mapping template; without that name the warning stands and
                    // isAlternateValue stays false.
                    if (!string.IsNullOrEmpty(warningMessage) && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        // The case-insensitive "_Not_Mapped_" marker means no alternate was chosen
                        // for this field.
                        if (!string.Equals(ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, "_Not_Mapped_", StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // The alternate is parsed under the current culture only, without
                                // the configured date and time format.
                                discussionLastUpdatedDate = DateTime.Parse(ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                // On success the earlier warning text is kept; it is still logged
                                // below but no longer raises isWarningExist.
                                isAlternateValue = true;
                            }
                            catch (Exception exception)
                            {
                                isAlternateValue = false;
                                // A failed alternate appends its own reason, so the logged text
                                // carries both the original failure and the alternate failure.
                                warningMessage += " The alternate value specified for [" + ColumnMappingTemplate.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + "] is not a valid Date. " + exception.Message;
                            }
                        }
                        else
                        {
                            // With no alternate mapped the case counts as handled.
                            // discussionLastUpdatedDate keeps the value the switch left, which is
                            // MinValue on every path that produces a warning, and only a note is
                            // added.
                            isAlternateValue = true;
                            warningMessage += "Alternate value not mapped, system date will be applied. ";
                        }
                    }
                    if (!string.IsNullOrEmpty(warningMessage))
                    {
                        // Warnings are logged even when an alternate was accepted: the current
                        // currentListTitle and the message go to AppendLogSummary, and the result
                        // is stored back.
                        currentListTitle = AppendLogSummary(currentListTitle, warningMessage);
                        if (!isAlternateValue)
                        {
                            // isWarningExist is only ever raised here, and only if
                            // currentListTitle is non-empty after the append; the return ends the
                            // method, as the code after it would anyway.
                            isWarningExist = isWarningExist || currentListTitle != string.Empty;
                            return;
                        }
                    }
                }
            }
            else
            {
                // A refusing suffix means no lookup was tried; the suffix itself is logged and
                // raises isWarningExist under the same non-empty check.
                currentListTitle = AppendLogSummary(currentListTitle, resultString);
                isWarningExist = isWarningExist || currentListTitle != String.Empty;
            }
        }

        /// <summary>
        /// Sets the file's created date and then its modified date in two passes built like
        /// ImportDiscussionBoardDate. Most options write itemCreated and itemModified; the
        /// user-profile option writes importedCreatedDate and importedModifiedDate instead.
        /// Created-date problems go to isDraftMode and warnDateValueCreated, and modified-date
        /// problems go to isPublishMode and approvalComment. When the target site's version is
        /// above 1, parsed dates are converted to UTC.
        /// </summary>
        private void ImportFileDates(FileItem sourceFile)
        {
            string resultString = "";
            bool isAlternateValue = false;
            // BuildFileDateSuffix(true, true) controls the created date; BuildFileDateSuffix(true,
            // false) further down controls the modified date.
            resultString = BuildFileDateSuffix(true, true);
            string warningMessage;
            ColumnDefinition userProfile;
            string dateString;
            // The created date is processed when the suffix is empty or the target site's version,
            // cast to int, is above 1. For example, version 2 goes ahead even with a non-empty
            // suffix, and that suffix is then never logged, while version 1 with a suffix goes to
            // the else branch.
            if (resultString == string.Empty || (int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
            {
                // With the flag off, itemCreated, isDraftMode and warnDateValueCreated are left as
                // they were.
                if (ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
                {
                    dateString = string.Empty;
                    warningMessage = string.Empty;
                    SystemDateUpdateOptions dateOption = ColumnMappingTemplate.MetadataSettings.FileCreatedDateOptions;
                    switch (dateOption)
                    {
                        case SystemDateUpdateOptions.AssignMinDate:
                            itemCreated = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.GetFromUserProfile:
                            userProfile = null;
                            // The key "SPO-UPADate" is looked up in ViewCollection.UserProfiles;
                            // when found, its column definition identifies the cell in sourceRow
                            // that holds the date.
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-UPADate", out userProfile))
                            {
                                // If the key is present but its definition is null, or the cell is
                                // null, importedCreatedDate is left unchanged and no warning is
                                // made.
                                if (userProfile != null)
                                {
                                    // The cell key is userProfile.ShowInEditView() passed through
                                    // TokenEncoder.ValueParser.ToKey, and the read on the next
                                    // lines builds the same key again.
                                    if (sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                    {
                                        try
                                        {
                                            // TryParse uses the current culture and does not throw
                                            // on bad text; it sets importedCreatedDate to
                                            // DateTime.MinValue and returns false, which is
                                            // ignored here. Unreadable text therefore gives
                                            // MinValue with no warning, and the catch is reached
                                            // only by exceptions from the other calls in the
                                            // statement.
                                            DateTime.TryParse(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), out importedCreatedDate);
                                        }
                                        catch (Exception exception)
                                        {
                                            warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileCreatedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                            itemCreated = DateTime.MinValue;
                                            isAlternateValue = false;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Without the key, itemCreated's ticks are reused with Kind set to
                                // Utc. The value is relabelled, not converted, so a local time
                                // keeps its digits.
                                importedCreatedDate = new DateTime(itemCreated.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.AssignCurrentDate:
                            // Reset first so a failed parse leaves MinValue.
                            itemCreated = DateTime.MinValue;
                            dateString = ColumnMappingTemplate.MetadataSettings.FileCreatedDate;
                            // dateTimeFormat is declared in this section, but every section of a
                            // switch shares one scope, so the GetFromColumn section below can
                            // assign and use the same variable.
                            string dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                            try
                            {
                                // Parsed under the current culture with no fixed format, unlike
                                // the GetFromColumn section.
                                itemCreated = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                // Each accepted date on a site above version 1 is stored in UTC;
                                // ToUniversalTime treats a value whose Kind is unspecified as
                                // local time.
                                if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                {
                                    itemCreated = itemCreated.ToUniversalTime();
                                }
                            }
                            catch (Exception exception)
                            {
                                warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileCreatedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                itemCreated = DateTime.MinValue;
                                isAlternateValue = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromColumn:
                            // Reset first so that a missing row or column leaves MinValue for
                            // itemCreated.
                            itemCreated = DateTime.MinValue;

                            if (matchedRow != null)
                            {
                                // The setting names a column in fileIntegrationTable; if the
                                // column is absent, the warning names it and no parse is tried.
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileCreatedDate))
                                {
                                    dateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FileCreatedDate].ToString();
                                    // Assigned again because the AssignCurrentDate section's
                                    // assignment never runs on this path.
                                    dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                                    try
                                    {
                                        // A format that trims to empty selects a loose
                                        // current-culture parse; otherwise the cell must match the
                                        // format exactly under the invariant culture.
                                        if (dateTimeFormat.Trim() == string.Empty)
                                        {
                                            itemCreated = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            itemCreated = DateTime.ParseExact(dateString, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                        // Conversion runs only after a successful parse, so the
                                        // MinValue written in the catch is never shifted.
                                        if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                        {
                                            itemCreated = itemCreated.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileCreatedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                        itemCreated = DateTime.MinValue;
                                        isAlternateValue = false;
                                    }
                                }
                                else
                                {
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileCreatedDate + "] does not exist. ";
                                }
                            }
                            else
                            {
                                // No matched row: the ITEM_TABLE_NO_DATA_WARNING resource text
                                // becomes the warning, and itemCreated stays MinValue.
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // The alternate step follows the discussion board method, except that messages
                    // here replace the warning instead of being appended, so the final text
                    // describes only the alternate outcome.
                    if (warningMessage != string.Empty && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!string.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate, "_Not_Mapped_", StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // Like the main value, the alternate is parsed under the current
                                // culture and converted to UTC when the site version is above 1.
                                itemCreated = DateTime.Parse(ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                {
                                    itemCreated = itemCreated.ToUniversalTime();
                                }
                                isAlternateValue = true;
                                // On success the original failure text is dropped, and
                                // warnDateValueCreated will carry only this notice.
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate + "\" specified for the Date applied. ";
                            }
                            catch (Exception exception)
                            {
                                isAlternateValue = false;
                                // On failure the message is rebuilt from the exception text, the
                                // alternate value and Strings.InvalidAlternateDateSuffix();
                                // isAlternateValue stays false.
                                warningMessage = " The alternate value specified for [" + exception.Message + "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedDate + Strings.InvalidAlternateDateSuffix();
                            }
                        }
                        else
                        {
                            // With no alternate mapped the case counts as handled. itemCreated is
                            // not reassigned here and keeps the switch's value, which is MinValue
                            // on every path that produces a warning.
                            isAlternateValue = true;
                            warningMessage = "Alternate value \"" + DateTime.Now.ToString() + "\" specified for the Date applied. ";
                        }
                    }
                    if (warningMessage != string.Empty)
                    {
                        // An accepted alternate clears isDraftMode and stores the notice as it is.
                        // An unresolved failure sets isDraftMode and gets a Created Date heading
                        // through AppendLogSummary.
                        if (isAlternateValue)
                        {
                            isDraftMode = false;
                            warnDateValueCreated = warningMessage;
                        }
                        else
                        {
                            isDraftMode = true;
                            warnDateValueCreated = AppendLogSummary("The value specified for Created Date could not be processed. ", warningMessage);
                        }
                    }
                }
            }
            else
            {
                // This branch is reached only when the suffix is non-empty and the site version is
                // 1 or lower; it sets isDraftMode and records the suffix as the reason.
                isDraftMode = true;
                warnDateValueCreated = AppendLogSummary("The value specified for Created Date could not be processed. ", resultString);
            }

            // The modified date has no site-version bypass, so a non-empty suffix always refuses
            // it.
            resultString = BuildFileDateSuffix(true, false);
            if (resultString == string.Empty)
            {
                if (ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
                {
                    warningMessage = string.Empty;
                    dateString = string.Empty;
                    // Reset so that an alternate accepted for the created date does not count for
                    // the modified date.
                    isAlternateValue = false;
                    switch (ColumnMappingTemplate.MetadataSettings.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.AssignMinDate:
                            itemModified = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.GetFromUserProfile:
                            userProfile = null;
                            // Same pattern as the created date, using the "SPO-EDPDate" key and
                            // filling importedModifiedDate; text that TryParse cannot read gives
                            // MinValue with no warning.
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-EDPDate", out userProfile))
                            {
                                if (userProfile != null)
                                {
                                    if (sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                    {
                                        try
                                        {
                                            DateTime.TryParse(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), out importedModifiedDate);
                                        }
                                        catch (Exception exception)
                                        {
                                            warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileModifiedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                            itemModified = DateTime.MinValue;
                                            isAlternateValue = false;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Without the key, itemModified's ticks are relabelled as Utc, not
                                // converted.
                                importedModifiedDate = new DateTime(itemModified.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.AssignCurrentDate:
                            itemModified = DateTime.MinValue;
                            // Parsed under the current culture only; the configured format applies
                            // only in the GetFromColumn section.
                            dateString = ColumnMappingTemplate.MetadataSettings.FileModifiedDate;
                            string dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                            try
                            {
                                itemModified = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                {
                                    itemModified = itemModified.ToUniversalTime();
                                }
                            }
                            catch (Exception exception)
                            {
                                warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileModifiedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                itemModified = DateTime.MinValue;
                                isAlternateValue = false;
                            }
                            break;
                        case SystemDateUpdateOptions.GetFromColumn:
                            // Reset so that a missing row, a missing column or a failed parse
                            // leaves MinValue.
                            itemModified = DateTime.MinValue;
                            if (matchedRow != null)
                            {
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileModifiedDate))
                                {
                                    dateString = matchedRow[ColumnMappingTemplate.MetadataSettings.FileModifiedDate].ToString();
                                    // Assigned here because the declaring section's assignment
                                    // does not run on this path.
                                    dateTimeFormat = ExportConfig.Lookup.DateFormat + " " + ExportConfig.Lookup.TimeFormat;
                                    try
                                    {
                                        if (dateTimeFormat.Trim() == string.Empty)
                                        {
                                            itemModified = DateTime.Parse(dateString, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            itemModified = DateTime.ParseExact(dateString, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                        // Conversion to UTC follows only a successful parse, for
                                        // sites above version 1.
                                        if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                        {
                                            itemModified = itemModified.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileModifiedDate + "] is not a valid Date. " + exception.Message + " " + TokenEncoder.FormatHelper.ToText(dateString);
                                        itemModified = DateTime.MinValue;
                                        isAlternateValue = false;
                                    }
                                }
                                else
                                {
                                    // The named column is absent, so itemModified keeps the
                                    // MinValue set at the start of this section.
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileModifiedDate + "] does not exist. ";
                                }
                            }
                            else
                            {
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // Same alternate rules as for the created date; the outcome goes to
                    // isPublishMode and approvalComment instead.
                    if (!string.IsNullOrEmpty(warningMessage) && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!string.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate, "_Not_Mapped_", StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                itemModified = DateTime.Parse(ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                if ((int)SiteSettings.GetService().GetTargetSite().GetVersion() > 1)
                                {
                                    itemModified = itemModified.ToUniversalTime();
                                }
                                isAlternateValue = true;
                                // On success this notice replaces the original warning text.
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate + "\" specified for the Date applied. ";
                            }
                            catch (Exception exception)
                            {
                                isAlternateValue = false;
                                // On failure the message is rebuilt from the exception, the
                                // alternate value and Strings.InvalidAlternateDateSuffix(), and
                                // isPublishMode will be set below.
                                warningMessage = " The alternate value specified for [" + exception.Message + "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedDate + Strings.InvalidAlternateDateSuffix();
                            }
                        }
                        else
                        {
                            isAlternateValue = true;
                            // The message quotes the current local time followed by
                            // Strings.ModifiedDateNowSuffix(); itemModified keeps the switch's
                            // value.
                            warningMessage = "Alternate value \"" + DateTime.Now.ToString() + Strings.ModifiedDateNowSuffix();
                        }
                    }
                    if (!string.IsNullOrEmpty(warningMessage))
                    {
                        // Both outcomes return, which is also the end of the method. With no
                        // warning, isPublishMode and approvalComment are left as they were.
                        if (isAlternateValue)
                        {
                            isPublishMode = false;
                            approvalComment = warningMessage;
                            return;
                        }
                        isPublishMode = true;
                        approvalComment = AppendLogSummary("The value specified for Modified Date could not be processed. ", warningMessage);
                        return;
                    }
                }
            }
            else
            {
                // A refusing suffix sets isPublishMode and records the suffix as the Modified Date
                // reason.
                isPublishMode = true;
                approvalComment = AppendLogSummary("The value specified for Modified Date could not be processed. ", resultString);
            }
        }
        /// <summary>
        /// Sets Created by.
        /// </summary>

        private void ImportFileUsers()
        {
            // Resolves the file's Created By into itemTitle and defaultWebTitle, then its Modified
            // By into itemDisplayName and defaultListTitle, and registers each one through
            // SetMappedSPUser. isCacheLoaded, isLegacyMode, rawRuleText and sourceLabel are
            // cleared first, so no outcome from an earlier item survives. Afterwards isCacheLoaded
            // and rawRuleText describe Created By, and isLegacyMode and sourceLabel describe
            // Modified By.
            string resultString = "";
            string alternateValue = string.Empty;
            // Starts as Strings.UnresolvedUser() and stays that way under AssignEmptyText or a
            // missing column, so SetMappedSPUser always receives a value.
            string resolvedUser = Strings.UnresolvedUser();
            bool isAlternateValue = false;
            isCacheLoaded = false;
            isLegacyMode = false;
            rawRuleText = "";
            sourceLabel = "";
            // BuildFileUserSuffix(true, true) controls Created By; BuildFileUserSuffix(true,
            // false) further down controls Modified By.
            resultString = BuildFileUserSuffix(true, true);
            string warningMessage;
            ColumnDefinition userProfile;
            if (resultString == string.Empty)
            {
                // The step runs only when the server type is not 102 or the site is online, and
                // the template asks for Created By; otherwise nothing is mapped and no message is
                // recorded.
                if ((SiteSettings.GetServerType() != 102 || SiteSettings.IsOnline()) && ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy)
                {
                    warningMessage = string.Empty;
                    switch (ColumnMappingTemplate.MetadataSettings.FileCreatedByOptions)
                    {
                        case SystemUserUpdateOptions.AssignEmptyText:
                            // Empty text leaves resolvedUser as the unresolved placeholder.
                            itemTitle = string.Empty;
                            break;
                        case SystemUserUpdateOptions.GetFromSystemUserAccount:
                            userProfile = null;
                            // With the "SPO-Author" key the user text comes from sourceRow and is
                            // resolved with itemTitle as the third argument. If the definition or
                            // the cell is null, defaultWebTitle keeps its earlier value and that
                            // value is still used as resolvedUser.
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-Author", out userProfile))
                            {
                                if (userProfile != null && sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                {
                                    defaultWebTitle = ResolveUser(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), false, itemTitle);
                                }
                                resolvedUser = defaultWebTitle;
                            }
                            else
                            {
                                itemTitle = itemTitle.Substring(itemTitle.LastIndexOf("\\") + 1);
                                // Here itemVersion is the value resolved, with the second argument
                                // true and the trimmed itemTitle as the third.
                                defaultWebTitle = ResolveUser(itemVersion, true, itemTitle);
                                resolvedUser = defaultWebTitle;
                            }
                            break;
                        case SystemUserUpdateOptions.AssignName:
                            // The configured name is both the value to resolve and the third
                            // argument.
                            itemTitle = ColumnMappingTemplate.MetadataSettings.FileCreatedBy;
                            defaultWebTitle = ResolveUser(itemTitle, false, itemTitle);
                            resolvedUser = defaultWebTitle;
                            break;
                        case SystemUserUpdateOptions.GetFromColumn:
                            if (matchedRow != null)
                            {
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileCreatedBy))
                                {
                                    // The cell from the template-named column is taken as the
                                    // user; a missing column instead writes a warning and leaves
                                    // resolvedUser unresolved.
                                    itemTitle = matchedRow[ColumnMappingTemplate.MetadataSettings.FileCreatedBy].ToString();
                                    defaultWebTitle = ResolveUser(itemTitle, false, itemTitle);
                                    resolvedUser = defaultWebTitle;
                                }
                                else
                                {
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileCreatedBy + "] does not exist. ";
                                }
                            }
                            else
                            {
                                // No matched row: the ITEM_TABLE_NO_DATA_WARNING resource text is
                                // the warning, and itemTitle keeps its earlier value for the
                                // mapping call.
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // setting mapped value
                    warningMessage = warningMessage + SetMappedSPUser("SPO-Author", itemTitle, resolvedUser);

                    // Logged before the alternate step, so the entry shows the original warning,
                    // including any text added by SetMappedSPUser, together with itemTitle and
                    // resolvedUser.
                    ExportLogger.GetInstance().WriteToLog(Strings.LogCategory(), Strings.LogSource(), new object[] { Strings.CreatedByLogEntry(), warningMessage, itemTitle, resolvedUser });
                    // Alternates are tried only when there is a warning and ExportConfig.Lookup
                    // names a column mapping template.
                    if (warningMessage != string.Empty && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        // A SystemAccount alternate is resolved through the site service, and the
                        // result overwrites defaultWebTitle even when resolution fails.
                        if (ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.SystemAccount)
                        {
                            alternateValue = string.Empty;
                            defaultWebTitle = SiteSettings.GetService().ResolveUser(ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedBy, UserIDQueryType.SystemAccount, ref alternateValue);
                            // Resolution counts as failed when the service returns the resource
                            // text for the system account or for user not found; the original
                            // warning then stands.
                            if (defaultWebTitle == GetResourceValue("USER_BULK_UPLOAD_SYSTEM_ACCOUNT") || defaultWebTitle == GetResourceValue("USER_BULK_UPLOAD_USER_NOT_FOUND"))
                            {
                                isAlternateValue = false;
                            }
                            else
                            {
                                // On success the notice replaces the original warning.
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFileCreatedBy + "\" specified for Created By applied. ";
                                isAlternateValue = true;
                            }
                        }
                        else
                        {
                            // Any other alternate type is accepted without a lookup, and the
                            // message names defaultUserName.
                            isAlternateValue = true;
                            warningMessage = "Alternate value \"" + defaultUserName + "\" specified for Created By applied. ";
                        }
                    }
                    if (warningMessage != string.Empty)
                    {
                        // An accepted alternate stores the notice in rawRuleText and leaves
                        // isCacheLoaded false. A failure sets isCacheLoaded and isWarningExist and
                        // gets a Created By heading.
                        if (isAlternateValue)
                        {
                            rawRuleText = warningMessage;
                        }
                        else
                        {
                            isCacheLoaded = true;
                            isWarningExist = true;
                            rawRuleText = AppendLogSummary("The value specified for Created By could not be processed. ", warningMessage);
                        }
                    }
                }
            }
            else
            {
                // A refusing suffix sets isCacheLoaded and records the reason but does not touch
                // isWarningExist.
                isCacheLoaded = true;
                rawRuleText = AppendLogSummary("The value specified for Created By could not be processed. ", resultString);
            }

            // Modified By repeats the same steps with the "SPO-Editor" key, itemDisplayName,
            // itemLevel and defaultListTitle.
            resultString = BuildFileUserSuffix(true, false);
            if (resultString == String.Empty)
            {
                if ((SiteSettings.GetServerType() != 102 || SiteSettings.IsOnline()) && ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy)
                {
                    warningMessage = string.Empty;
                    // Both values are reset so the Created By outcome does not carry over into
                    // Modified By.
                    isAlternateValue = false;
                    resolvedUser = Strings.UnresolvedUser();
                    switch (ColumnMappingTemplate.MetadataSettings.FileModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.AssignEmptyText:
                            itemDisplayName = string.Empty;
                            break;
                        case SystemUserUpdateOptions.GetFromSystemUserAccount:
                            userProfile = null;
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-Editor", out userProfile))
                            {
                                // A null definition or cell leaves defaultListTitle at its earlier
                                // value, which still becomes resolvedUser.
                                if (userProfile != null && sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                {
                                    defaultListTitle = ResolveUser(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), false, itemDisplayName);
                                }
                                resolvedUser = defaultListTitle;
                            }
                            else
                            {
                                // Drops everything up to the last backslash; text without a
                                // backslash is kept whole.
                                itemDisplayName = itemDisplayName.Substring(itemDisplayName.LastIndexOf("\\") + 1);
                                defaultListTitle = ResolveUser(itemLevel, true, itemDisplayName);
                                resolvedUser = defaultListTitle;
                            }
                            break;
                        case SystemUserUpdateOptions.AssignName:
                            itemDisplayName = ColumnMappingTemplate.MetadataSettings.FileModifiedBy;
                            defaultListTitle = ResolveUser(itemDisplayName, false, itemDisplayName);
                            resolvedUser = defaultListTitle;
                            break;
                        case SystemUserUpdateOptions.GetFromColumn:
                            if (matchedRow != null)
                            {
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FileModifiedBy))
                                {
                                    // The cell text becomes itemDisplayName and is resolved; a
                                    // missing column writes a warning instead.
                                    itemDisplayName = matchedRow[ColumnMappingTemplate.MetadataSettings.FileModifiedBy].ToString();
                                    defaultListTitle = ResolveUser(itemDisplayName, false, itemDisplayName);
                                    resolvedUser = defaultListTitle;
                                }
                                else
                                {
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FileModifiedBy + "] does not exist. ";
                                }
                            }
                            else
                            {
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // setting mapped value
                    warningMessage = warningMessage + SetMappedSPUser("SPO-Editor", itemDisplayName, resolvedUser);

                    // Logged before the alternate step, with the original warning, itemDisplayName
                    // and resolvedUser.
                    ExportLogger.GetInstance().WriteToLog(Strings.LogCategory(), Strings.LogSource(), new object[] { Strings.ModifiedByLogEntry(), warningMessage, itemDisplayName, resolvedUser });
                    if (warningMessage != string.Empty && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.SystemAccount)
                        {
                            alternateValue = string.Empty;
                            // The result overwrites defaultListTitle even when it is the system
                            // account or user not found resource text.
                            defaultListTitle = SiteSettings.GetService().ResolveUser(ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedBy, UserIDQueryType.SystemAccount, ref alternateValue);
                            if (defaultListTitle == GetResourceValue("USER_BULK_UPLOAD_SYSTEM_ACCOUNT") || defaultListTitle == GetResourceValue("USER_BULK_UPLOAD_USER_NOT_FOUND"))
                            {
                                isAlternateValue = false;
                            }
                            else
                            {
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFileModifiedBy + "\" specified for Modified By applied. ";
                                isAlternateValue = true;
                            }
                        }
                        else
                        {
                            // Any non-SystemAccount alternate type is accepted without a lookup
                            // and names defaultUserName.
                            warningMessage = "Alternate value \"" + defaultUserName + "\" specified for Modified By applied. ";
                            isAlternateValue = true;
                        }
                    }
                    if (warningMessage != string.Empty)
                    {
                        // The outcome goes to isLegacyMode and sourceLabel; unlike Created By, a
                        // failure here does not set isWarningExist. Both branches return, which is
                        // also the end of the method.
                        if (isAlternateValue)
                        {
                            isLegacyMode = false;
                            sourceLabel = warningMessage;
                            return;
                        }
                        isLegacyMode = true;
                        sourceLabel = AppendLogSummary("The value specified for Modified By could not be processed. ", warningMessage);
                        return;
                    }
                }
            }
            else
            {
                // A refusing suffix records the reason and sets isLegacyMode.
                sourceLabel = AppendLogSummary("The value specified for Modified By could not be processed. ", resultString);
                isLegacyMode = true;
            }
        }

        /// <summary>
        /// Resolves a folder's Created By into folderDescription and folderCreatedByResult, then
        /// its Modified By into folderContentType and folderModifiedByResult, using the same gate,
        /// switch, alternate and outcome steps as ImportFileUsers. It differs in several ways:
        /// there is no server-type check, the fallback name comes from sourceFolder, and alternates
        /// are chosen by the "_Not_Mapped_" marker and resolved with ResolveUser. It also writes no
        /// ExportLogger entry, never sets isWarningExist, and does not clear the outcome fields at
        /// the start.
        /// </summary>
        private void ImportFolderUsers(ExportItem expfolder, ExportItem sourceFolder)
        {
            string resultString = "";
            string warningMessage = string.Empty;
            bool isAlternateValue = false;
            ColumnDefinition userProfile;
            // BuildFileUserSuffix(false, true) controls folder Created By;
            // BuildFileUserSuffix(false, false) further down controls Modified By.
            resultString = BuildFileUserSuffix(false, true);
            if (resultString == string.Empty)
            {
                if (ColumnMappingTemplate.MetadataSettings.ImportFolderCreatedBy)
                {
                    warningMessage = string.Empty;
                    switch (ColumnMappingTemplate.MetadataSettings.FolderCreatedByOptions)
                    {
                        case SystemUserUpdateOptions.AssignEmptyText:
                            // Empty text leaves folderCreatedByResult with whatever value it
                            // already held, since this method does not reset it.
                            folderDescription = string.Empty;
                            break;
                        case SystemUserUpdateOptions.GetFromSystemUserAccount:
                            userProfile = null;
                            // As for files, the "SPO-Author" key selects the cell in sourceRow; a
                            // null definition or cell leaves folderCreatedByResult unchanged.
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-Author", out userProfile))
                            {
                                if (userProfile != null && sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                {
                                    folderCreatedByResult = ResolveUser(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), false, folderDescription);
                                }
                            }
                            else
                            {
                                // The name is cut at the first backslash, not the last, and comes
                                // from sourceFolder.CreatedBy; with no backslash, IndexOf gives -1
                                // and the whole string is kept. folderAuthorFallback is the value
                                // resolved.
                                folderDescription = sourceFolder.CreatedBy.Substring(sourceFolder.CreatedBy.IndexOf("\\") + 1);
                                folderCreatedByResult = ResolveUser(folderAuthorFallback, true, folderDescription);
                            }
                            break;
                        case SystemUserUpdateOptions.AssignName:
                            folderDescription = ColumnMappingTemplate.MetadataSettings.FolderCreatedBy;
                            folderCreatedByResult = ResolveUser(folderDescription, false, folderDescription);
                            break;
                        case SystemUserUpdateOptions.GetFromColumn:
                            if (matchedRow != null)
                            {
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FolderCreatedBy))
                                {
                                    // The cell text from the template-named column becomes
                                    // folderDescription and is resolved.
                                    folderDescription = matchedRow[ColumnMappingTemplate.MetadataSettings.FolderCreatedBy].ToString();
                                    folderCreatedByResult = ResolveUser(folderDescription, false, folderDescription);
                                }
                                else
                                {
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FolderCreatedBy + "] does not exist. ";
                                }
                            }
                            else
                            {
                                // No matched row: the ITEM_TABLE_NO_DATA_WARNING resource text is
                                // the warning.
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // setting mapped value
                    warningMessage = warningMessage + SetMappedSPUser("SPO-Author", folderDescription, folderCreatedByResult);

                    // Here the alternate is chosen by the "_Not_Mapped_" marker, not by an
                    // alternate type, and is resolved with this class's ResolveUser.
                    if (!string.IsNullOrEmpty(warningMessage) && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!string.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedBy, "_Not_Mapped_", StringComparison.InvariantCultureIgnoreCase))
                        {
                            folderCreatedByResult = ResolveUser(ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedBy, false, ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedBy);
                            // A result equal to the system account or user not found resource text
                            // counts as failure, and the original warning stands;
                            // folderCreatedByResult keeps that resource text.
                            if (folderCreatedByResult == GetResourceValue("USER_BULK_UPLOAD_SYSTEM_ACCOUNT") || folderCreatedByResult == GetResourceValue("USER_BULK_UPLOAD_USER_NOT_FOUND"))
                            {
                                isAlternateValue = false;
                            }
                            else
                            {
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFolderCreatedBy + "\" specified for Created By applied. ";
                                isAlternateValue = true;
                            }
                        }
                        else
                        {
                            // With no alternate mapped the case counts as handled, and the message
                            // names defaultUserName.
                            isAlternateValue = true;
                            warningMessage = "Alternate value \"" + defaultUserName + "\" specified for Created By applied. ";
                        }
                    }
                    if (warningMessage != string.Empty)
                    {
                        // An accepted alternate clears isCacheLoaded and stores the notice. A
                        // failure sets isCacheLoaded and gets a Created By heading.
                        if (isAlternateValue)
                        {
                            isCacheLoaded = false;
                            rawRuleText = warningMessage;
                        }
                        else
                        {
                            isCacheLoaded = true;
                            rawRuleText = AppendLogSummary("The value specified for Created By could not be processed. ", warningMessage);
                        }
                    }
                }
            }
            else
            {
                // A refusing suffix sets isCacheLoaded and records the reason.
                isCacheLoaded = true;
                rawRuleText = AppendLogSummary("The value specified for Created By could not be processed. ", resultString);
            }

            resultString = BuildFileUserSuffix(false, false);
            if (resultString == String.Empty)
            {
                if (ColumnMappingTemplate.MetadataSettings.ImportFolderModifiedBy)
                {
                    warningMessage = string.Empty;
                    switch (ColumnMappingTemplate.MetadataSettings.FolderModifiedByOptions)
                    {
                        case SystemUserUpdateOptions.AssignEmptyText:
                            // Empty text leaves folderModifiedByResult with whatever value it
                            // already held.
                            folderContentType = string.Empty;
                            break;
                        case SystemUserUpdateOptions.GetFromSystemUserAccount:
                            userProfile = null;
                            if (ViewCollection.UserProfiles.TryGetValue("SPO-Editor", out userProfile))
                            {
                                if (userProfile != null && sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())] != null)
                                {
                                    folderModifiedByResult = ResolveUser(sourceRow[TokenEncoder.ValueParser.ToKey(userProfile.ShowInEditView())].ToString(), false, folderContentType);
                                }
                            }
                            else
                            {
                                // Cut at the first backslash of sourceFolder.ModifiedBy;
                                // folderEditorFallback is the value resolved.
                                folderContentType = sourceFolder.ModifiedBy.Substring(sourceFolder.ModifiedBy.IndexOf("\\") + 1);
                                folderModifiedByResult = ResolveUser(folderEditorFallback, true, folderContentType);
                            }
                            break;
                        case SystemUserUpdateOptions.AssignName:
                            folderContentType = ColumnMappingTemplate.MetadataSettings.FolderModifiedBy;
                            folderModifiedByResult = ResolveUser(folderContentType, false, folderContentType);
                            break;
                        case SystemUserUpdateOptions.GetFromColumn:
                            if (matchedRow != null)
                            {
                                if (fileIntegrationTable.Columns.Contains(ColumnMappingTemplate.MetadataSettings.FolderModifiedBy))
                                {
                                    folderContentType = matchedRow[ColumnMappingTemplate.MetadataSettings.FolderModifiedBy].ToString();
                                    // The cell text becomes folderContentType and is resolved.
                                    folderModifiedByResult = ResolveUser(folderContentType, false, folderContentType);
                                }
                                else
                                {
                                    warningMessage = "The value specified for  [" + ColumnMappingTemplate.MetadataSettings.FolderModifiedBy + "] does not exist. ";
                                }
                            }
                            else
                            {
                                warningMessage = GetResourceValue("ITEM_TABLE_NO_DATA_WARNING");
                            }
                            break;
                    }
                    // setting mapped value
                    warningMessage = warningMessage + SetMappedSPUser("SPO-Editor", folderContentType, folderModifiedByResult);

                    // Same alternate rules as folder Created By, applied to the Modified By
                    // settings.
                    if (warningMessage != string.Empty && ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != String.Empty)
                    {
                        if (!string.Equals(ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedBy, "_Not_Mapped_", StringComparison.InvariantCultureIgnoreCase))
                        {
                            folderModifiedByResult = ResolveUser(ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedBy, false, ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedBy);
                            // A system account or user not found result counts as failure and
                            // leaves that resource text in folderModifiedByResult.
                            if (folderModifiedByResult == GetResourceValue("USER_BULK_UPLOAD_SYSTEM_ACCOUNT") || folderModifiedByResult == GetResourceValue("USER_BULK_UPLOAD_USER_NOT_FOUND"))
                            {
                                isAlternateValue = false;
                            }
                            else
                            {
                                warningMessage = "Alternate value \"" + ColumnMappingTemplate.MetadataSettings.AlternateFolderModifiedBy + "\" specified for Modified By applied. ";
                                isAlternateValue = true;
                            }
                        }
                        else
                        {
                            warningMessage = "Alternate value \"" + defaultUserName + "\" specified for Modified By applied. ";
                            isAlternateValue = true;
                        }
                    }
                    if (warningMessage != string.Empty)
                    {
                        // An accepted alternate clears isLegacyMode; a failure sets it and gets a
                        // Modified By heading. Both branches return at the method's end.
                        if (isAlternateValue)
                        {
                            isLegacyMode = false;
                            sourceLabel = warningMessage;
                            return;
                        }
                        isLegacyMode = true;
                        sourceLabel = AppendLogSummary("The value specified for Modified By could not be processed. ", warningMessage);
                        return;
                    }
                }
            }
            else
            {
                // A refusing suffix sets isLegacyMode and records the suffix as the Modified By
                // reason.
                isLegacyMode = true;
                sourceLabel = AppendLogSummary("The value specified for Modified By could not be processed ", resultString);
            }
        }
        #endregion 
    }
}
