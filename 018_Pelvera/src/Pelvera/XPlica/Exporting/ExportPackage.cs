/*
 * Builds the metadata text written for SharePoint list items, files and folders, and works out the
 * created and modified dates to apply to an imported file. Each metadata builder walks a field map
 * and takes each field's raw value. It repairs the value with RepairValue, filters choice values
 * through RetainUsers, formats it with AssignFinalMetadata and GetFinalValue, and appends the
 * result to a StringBuilder. The builders change shared settings on m_SPUtility (DateTimeMask,
 * UserValueType, DateTimeMetadataValueKind) while they run and put some of them back in finally
 * blocks, so later calls start from the lookup defaults again. On any uncaught exception the
 * builders log the message and return an empty string instead of partial text.
 * AssignFileCreatedModifiedDate picks each date by its configured option and records the outcome
 * in the ErrLog and exception-flag fields.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Specialized;
using System.Data.Common;
using System.Data.OleDb;
using System.Globalization;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Client;
namespace Pelvera.XPlica.Exporting
{
    public partial class ExportPackage : ExportProcessorBase, IExportProcessor
    {
        /// <summary>
        /// To get metadata from Sharepoint and place it in log
        /// </summary>
        /// <param name="listItem"></param>
        /// <param name="cancelProcess"></param>
        /// <returns></returns>
        private string GetSharePointMetadataForLog(SPListItem listItem, ref Boolean cancelProcess)
        {
            // Collects one block of text per field that produces output; the blocks end up
            // separated by a blank line.
            StringBuilder sb = new StringBuilder();
            try
            {
                // Work only starts if SharePoint column export is enabled or the map holds
                // SharePoint fields; otherwise the empty builder gives an empty result.
                if (m_Packager.Metadata.ExportSharePointColumns != ExportMetadataSource.None || m_FieldMap.SharePointFields.Count != 0)
                {
                    // The source web's locale supplies the date and time patterns for the mask set
                    // inside the loop.
                    CultureInfo cultureInfo = new CultureInfo(m_SourceWeb.Locale, false);



                    foreach (SPField itemField in m_FieldMap.SharePointFields.Keys)
                    {

                        // The mask is reset on every pass because the all-day branch below swaps
                        // in a mask from m_SPUtility.Locale, and without this reset that mask
                        // would carry over to the next field.
                        m_SPUtility.DateTimeMask = cultureInfo.DateTimeFormat.ShortDatePattern + Constants.DATE_TIME_SEPARATOR + cultureInfo.DateTimeFormat.LongTimePattern;
                        // The user value type is set to its default while log metadata is built;
                        // the finally block restores the configured type.
                        m_SPUtility.UserValueType = default(UserIDQueryType);

                        // The mapping entry is read before the null check on itemField, so the key
                        // lookup itself must succeed for every key in the map.
                        ColumnValue mappingColumn = m_FieldMap.SharePointFields[itemField];

                        // Only fields that IsColumnMapped accepts for this mapping entry produce
                        // output.
                        if (itemField != null && IsColumnMapped(mappingColumn, itemField))
                        {
                            // The value itself comes from m_ColumnValues, keyed by the field's
                            // internal name, not from the mapping entry read above.
                            ColumnValue ExcelcolumnMap = m_ColumnValues[itemField.InternalName];
                            string metadata = string.Empty;
                            string localShareMetadata = string.Empty;
                            string localValue = string.Empty;
                            string choice = string.Empty;

                            // When the value is null, localValue stays empty and the field still
                            // passes through the choice, metadata and user steps below.
                            if (ExcelcolumnMap.Value != null)
                            {
                                // Date rewriting applies only to fields of a list whose
                                // CalendarType is 1, and only to a value that m_ColumnValues
                                // actually holds.
                                if (itemField.ParentList.CalendarType == 1 && m_ColumnValues.ContainsValue(ExcelcolumnMap))
                                {
                                    // Of those fields, only the end date and event date fields are
                                    // candidates; the match ignores case.
                                    if (string.Equals(itemField.InternalName, Constants.END_DATE_FIELD, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.InternalName, Constants.EVENT_DATE_FIELD, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        try
                                        {
                                            ColumnValue mappingColumn1 = new ColumnValue();
                                            // The all-day flag is read from its own entry in
                                            // m_ColumnValues; a failed lookup lands in the catch
                                            // below and the date is left unchanged.
                                            mappingColumn1 = m_ColumnValues[Constants.ALL_DAY_EVENT_FIELD];
                                            if (mappingColumn1.Value != null)
                                            {
                                                string strAllDayEvent = mappingColumn1.Value as string;
                                                // Either of the two accepted all-day values,
                                                // compared without regard to case, turns on the
                                                // rewrite.
                                                if (string.Equals(strAllDayEvent, Constants.ALL_DAY_EVENT_VALUE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(strAllDayEvent, Constants.ALL_DAY_EVENT_ALT_VALUE, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    // The mask switches to m_SPUtility.Locale's patterns
                                                    // for the rest of this field; the next pass of the
                                                    // loop resets it.
                                                    CultureInfo cutureInfo = new CultureInfo(m_SPUtility.Locale, false);
                                                    m_SPUtility.DateTimeMask = cutureInfo.DateTimeFormat.ShortDatePattern + Constants.DATE_TIME_SEPARATOR + cutureInfo.DateTimeFormat.LongTimePattern;
                                                    string endDate = ExcelcolumnMap.Value as string;
                                                    DateTime dateTimeValue = DateTime.MinValue;

                                                    // The parent list's locale decides how the rewritten
                                                    // date is formatted, while parsing below uses the
                                                    // source web's locale.
                                                    CultureInfo cutureInfo1 = new CultureInfo(itemField.ParentList.Locale, false);

                                                    // Parsing with AssumeUniversal and AdjustToUniversal
                                                    // gives a UTC value, so the day taken from it is the
                                                    // UTC day; text that does not parse leaves the value
                                                    // untouched.
                                                    if (DateTime.TryParse(endDate, new CultureInfo(m_SourceWeb.Locale, false), DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dateTimeValue))
                                                    {
                                                        DateTime datetime1 = DateTime.MinValue;
                                                        // The time of day is dropped and replaced. If the
                                                        // list's TimeZone is above zero, a value on day D
                                                        // becomes D at 23:59:00 UTC; otherwise it becomes D
                                                        // at 00:00:00 UTC.
                                                        if (itemField.ParentList.TimeZone > 0)
                                                        {
                                                            datetime1 = new DateTime(dateTimeValue.Year, dateTimeValue.Month, dateTimeValue.Day, 23, 59, 00, DateTimeKind.Utc);
                                                        }
                                                        else
                                                        {
                                                            datetime1 = new DateTime(dateTimeValue.Year, dateTimeValue.Month, dateTimeValue.Day, 00, 00, 00, DateTimeKind.Utc);
                                                        }
                                                        // ToString with a DateTimeFormatInfo uses that
                                                        // culture's general date and time pattern.
                                                        endDate = datetime1.ToString(cutureInfo1.DateTimeFormat);
                                                        // Logs the field name, the old value and the new
                                                        // value at trace level before the value is replaced.
                                                        Logger.GetInstance().WriteToLog(Constants.LOG_TRACE, Constants.METHOD_GET_SP_METADATA_LOG, new object[] { Constants.ALL_DAY_EVENT_MESSAGE, itemField.InternalName, ExcelcolumnMap.Value, endDate });
                                                        // The rewritten text is stored back on the
                                                        // ColumnValue, and the RepairValue call below reads
                                                        // it from there.
                                                        ExcelcolumnMap.Value = endDate;
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // Any failure during the all-day rewrite is logged at
                                            // trace level only, and processing goes on with the
                                            // value as it stood.
                                            Logger.GetInstance().WriteToLog(Constants.LOG_TRACE, Constants.METHOD_GET_SP_METADATA_LOG, new object[] { Constants.ALL_DAY_EVENT_MESSAGE, ex.Message });
                                        }
                                    }
                                }
                                // RepairValue normalises the value's string form for this field
                                // before any further step sees it.
                                localValue = itemField.RepairValue(ExcelcolumnMap.Value.ToString());
                            }
                            // Single and multiple choice fields go through RetainUsers, which
                            // drops unresolved entries and returns messages about them in choice.
                            if (string.Equals(itemField.Type, Constants.CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.Type, Constants.MULTI_CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase))
                            {
                                localValue = RetainUsers(localValue, itemField, ref choice);
                            }
                            // The SharePoint source mode is passed here; the out value
                            // localShareMetadata is not used afterwards in this method.
                            metadata = AssignFinalMetadata(listItem, itemField, localValue, out localShareMetadata, AssignMetadataFrom.SharePoint);
                            // GetFinalValue joins the formatted metadata with any messages
                            // RetainUsers produced.
                            metadata = GetFinalValue(metadata, choice);
                            try
                            {
                                if (!string.IsNullOrEmpty(metadata))
                                {
                                    // Participant handling needs both the participant field type
                                    // and the participants display name, and only runs when
                                    // metadata is non-empty.
                                    if (string.Equals(itemField.Type, Constants.PARTICIPANT_FIELD_TYPE, StringComparison.InvariantCultureIgnoreCase) && string.Equals(itemField.DisplayName, Constants.PARTICIPANTS_FIELD, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // The flag is set even when localValue is empty, as long
                                        // as metadata was produced.
                                        m_HasParticipants = true;
                                        if (localValue != string.Empty)
                                        {
                                            string[] participants;
                                            // A value wrapped in quotes is split with
                                            // StringHelper.SplitQuotedValues; any other value is
                                            // split on VALUE_SEPARATOR with empty pieces dropped.
                                            if (localValue.StartsWith(Constants.QUOTE) && localValue.EndsWith(Constants.QUOTE))
                                            {
                                                participants = StringHelper.SplitQuotedValues(localValue);
                                            }
                                            else
                                            {
                                                participants = localValue.Split(new string[] { Constants.VALUE_SEPARATOR }, StringSplitOptions.RemoveEmptyEntries);
                                            }
                                            string strParticipants = string.Empty;
                                            foreach (string strParticipant in participants)
                                            {
                                                // Each name is followed by PARTICIPANT_SEPARATOR, so
                                                // the joined string always ends with one extra
                                                // separator.
                                                strParticipants += strParticipant + Constants.PARTICIPANT_SEPARATOR;
                                            }
                                            // Trim removes trailing whitespace first so that
                                            // TrimEnd can then strip trailing commas. For names a
                                            // and b with a separator of ", ", "a, b, " becomes "a,
                                            // b".
                                            strParticipants = strParticipants.Trim().TrimEnd(new char[] { ',' });
                                            // The joined list replaces whatever an earlier
                                            // participants field left in
                                            // RequiredParticipantLoginNames.
                                            RequiredParticipantLoginNames = strParticipants.Trim();
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Participant errors are logged and the field still goes on to the
                                // user and output steps.
                                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_PARTICIPANTS, ex.Message);
                            }
                            try
                            {
                                // User and multi-user fields add their users to the per-field
                                // collection in m_FieldMap.UserFieldValues, but only when that
                                // collection already exists for the field.
                                if (itemField.Type == Constants.USER_TYPE || itemField.Type == Constants.USER_MULTI_TYPE)
                                {
                                    if (m_FieldMap.UserFieldValues.ContainsKey(itemField))
                                    {
                                        StringCollection userCollection = m_FieldMap.UserFieldValues[itemField];
                                        string[] users = null;
                                        if (localValue.StartsWith(Constants.QUOTE) && localValue.EndsWith(Constants.QUOTE))
                                        {
                                            users = StringHelper.SplitQuotedValues(localValue);
                                        }
                                        else
                                        {
                                            users = localValue.Split(new string[] { Constants.VALUE_SEPARATOR }, StringSplitOptions.RemoveEmptyEntries);
                                        }
                                        foreach (String currentUser in users)
                                        {
                                            // Blank names and names that ContainsUser already
                                            // finds are skipped; the name is trimmed when added
                                            // but passed to ContainsUser untrimmed.
                                            if (!String.IsNullOrEmpty(currentUser.Trim()) && !ContainsUser(userCollection, currentUser))
                                            {
                                                userCollection.Add(currentUser.Trim());
                                            }
                                        }
                                        users = null;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Errors while collecting users are logged and do not stop the
                                // field's text from being added.
                                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_USER_COLLECTION, ex.Message);
                            }
                            if (metadata != string.Empty)
                            {
                                // Every block after the first is preceded by an extra line break,
                                // which gives one blank line between blocks.
                                if (sb.Length > 0)
                                {
                                    sb.AppendLine();
                                }
                                sb.AppendLine(metadata);
                            }
                        }
                    }
                }
                // Returns the collected text, or an empty string when no field produced output.
                return (sb.Length == 0) ? string.Empty : sb.ToString();
            }
            catch (Exception excp1)
            {
                // An exception here throws away everything collected so far; the method then falls
                // through and returns an empty string.
                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_SP_METADATA_LOG, excp1.Message);
            }
            finally
            {
                // Runs on success and on failure alike, putting the mask and user type back to the
                // lookup settings that other processing expects.
                m_SPUtility.DateTimeMask = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                m_SPUtility.UserValueType = m_Packager.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;
        }

        /// <summary>
        /// To get metadata from Sharepoint.
        /// </summary>
        /// <param name="file"></param>
        /// <param name="cancelProcess"></param>
        /// <returns></returns>
        private string GetMetadataFromSharePoint(SPFile file, ref Boolean cancelProcess)
        {
            // Builds file metadata from the mapped fields, one block per field, through
            // WriteMetadataToFinalValue.
            StringBuilder sb = new StringBuilder();
            try
            {
                // Only the export-columns setting gates this overload; the field map's SharePoint
                // field count plays no part here.
                if (m_Packager.Metadata.ExportSharePointColumns != ExportMetadataSource.None)
                {
                    new CultureInfo(m_SourceWeb.Locale, false);

                    // Date values are treated as local time while this method runs; the finally
                    // block sets the kind back to UTC.
                    m_SPUtility.DateTimeMetadataValueKind = DateTimeKind.Local;
                    // Iterates the mapped fields, whose raw value is the mapping's Source rather
                    // than an entry in m_ColumnValues.
                    foreach (SPField itemField in m_FieldMap.MappedFields.Keys)
                    {
                        MappingColumns documentMap = m_FieldMap.MappedFields[itemField];
                        if (itemField != null)
                        {
                            string shareValue = string.Empty;
                            string localValue = string.Empty;
                            string finalValue = string.Empty;
                            string choice = string.Empty;
                            // When Source is null, empty strings are still handed to
                            // WriteMetadataToFinalValue for the field.
                            if (documentMap.Source != null)
                            {
                                // The raw Source is repaired for the field first, and then choice
                                // filtering applies as in the other builders.
                                localValue = itemField.RepairValue(documentMap.Source);
                                if (string.Equals(itemField.Type, Constants.CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.Type, Constants.MULTI_CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    localValue = RetainUsers(localValue, itemField, ref choice);
                                }
                                // The file overload formats values in SharePoint mode.
                                finalValue = AssignFinalMetadata(file, itemField, localValue, out shareValue, AssignMetadataFrom.SharePoint);
                                finalValue = GetFinalValue(finalValue, choice);
                            }
                            // WriteMetadataToFinalValue appends the field's output to sb and can
                            // set cancelProcess through its ref argument.
                            WriteMetadataToFinalValue(itemField, localValue, shareValue, finalValue, sb, ref cancelProcess);
                        }
                    }
                }
                // Returns an empty string when no field wrote anything.
                return (sb.Length == 0) ? string.Empty : sb.ToString();
            }
            catch (Exception ex)
            {
                // A failure is logged and the method returns an empty string, not the partial
                // text.
                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_FILE_METADATA, ex.Message);
            }
            finally
            {
                // Restores mask, date kind and user type to the lookup defaults whatever state the
                // method leaves them in.
                m_SPUtility.DateTimeMask = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                m_SPUtility.DateTimeMetadataValueKind = DateTimeKind.Utc;
                m_SPUtility.UserValueType = m_Packager.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;
        }
        /// <summary>
        /// To get metadata from Sharepoint.
        /// </summary>
        /// <param name="listItem"></param>
        /// <param name="cancelProcess"></param>
        /// <returns></returns>
        private string GetMetadataFromSharePoint(SPListItem listItem, ref Boolean cancelProcess)
        {
            StringBuilder sb = new StringBuilder();
            // cancelProcess is cleared at the start so that only this call's fields can set it.
            cancelProcess = false;
            try
            {
                // Values are handled as local time during the loop; only this setting is restored
                // in the finally block.
                m_SPUtility.DateTimeMetadataValueKind = DateTimeKind.Local;
                // m_UserMetadataFlag is cleared before the fields are processed.
                m_UserMetadataFlag = false;
                foreach (SPField itemField in m_FieldMap.MappedFields.Keys)
                {

                    MappingColumns mappingColumn = null;
                    // Each field has its own try block, so one failing field is logged and the
                    // rest are still processed.
                    try
                    {
                        mappingColumn = m_FieldMap.MappedFields[itemField];

                        // Null fields and the three excluded display names, compared without
                        // regard to case in the invariant culture, are skipped.
                        if (itemField == null || string.Compare(Constants.EXCLUDED_FIELD_1, itemField.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Constants.EXCLUDED_FIELD_2, itemField.DisplayName, true, CultureInfo.InvariantCulture) == 0 || string.Compare(Constants.EXCLUDED_FIELD_3, itemField.DisplayName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        // The raw Source is used as it is, without the RepairValue step that the
                        // file and folder overloads apply.
                        string ShareMetadata = mappingColumn.Source, metadata, localShareMetadata = string.Empty, choice = string.Empty;


                        if (string.Equals(itemField.Type, Constants.CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.Type, Constants.MULTI_CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase))
                        {
                            ShareMetadata = RetainUsers(ShareMetadata, itemField, ref choice);
                        }


                        // List items are formatted in lookup mode, unlike the file overload.
                        metadata = AssignFinalMetadata(listItem, itemField, ShareMetadata, out localShareMetadata, AssignMetadataFrom.LookUp);
                        metadata = GetFinalValue(metadata, choice);

                        // The filtered Source is passed as the local value, next to the shared
                        // value returned by AssignFinalMetadata.
                        WriteMetadataToFinalValue(itemField, ShareMetadata, localShareMetadata, metadata, sb, ref cancelProcess);
                    }
                    catch (Exception ex)
                    {
                        Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_ITEM_METADATA_FIELD, ex.Message);
                    }
                }
                // Returns the collected blocks, or an empty string if none were written.
                return (sb.Length == 0) ? string.Empty : sb.ToString();
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_ITEM_METADATA, ex.Message);
            }
            finally
            {
                // Only the date kind is reset here; mask and user type are left as they are.
                m_SPUtility.DateTimeMetadataValueKind = DateTimeKind.Utc;
            }
            return string.Empty;
        }

        /// <summary>
        /// To get metadat from Sharepoint
        /// </summary>
        /// <param name="folder"></param>
        /// <param name="cancelProcess"></param>
        /// <returns></returns>
        private string GetMetadataFromSharePoint(SPFolder folder, ref Boolean cancelProcess)
        {
            // Builds folder metadata along the same path as the file overload, using the source
            // web's date patterns.
            StringBuilder sb = new StringBuilder();
            try
            {
                if (m_Packager.Metadata.ExportSharePointColumns != ExportMetadataSource.None)
                {
                    CultureInfo cultureInfo = new CultureInfo(m_SourceWeb.Locale, false);
                    // Unlike the file overload, the mask is switched to the source web's short
                    // date and long time patterns for the loop.
                    m_SPUtility.DateTimeMask = cultureInfo.DateTimeFormat.ShortDatePattern + Constants.DATE_TIME_SEPARATOR + cultureInfo.DateTimeFormat.LongTimePattern;
                    foreach (SPField itemField in m_FieldMap.MappedFields.Keys)
                    {
                        MappingColumns documentMap = m_FieldMap.MappedFields[itemField];
                        if (itemField != null)
                        {
                            string sharedlocalValue = string.Empty, finalValue = string.Empty, localValue = string.Empty, choice = string.Empty;
                            if (documentMap.Source != null)
                            {
                                localValue = itemField.RepairValue(documentMap.Source);
                                if (string.Equals(itemField.Type, Constants.CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.Type, Constants.MULTI_CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    localValue = RetainUsers(localValue, itemField, ref choice);
                                }
                                // Folders are formatted in lookup mode.
                                finalValue = AssignFinalMetadata(folder, itemField, localValue, out sharedlocalValue, AssignMetadataFrom.LookUp);
                                finalValue = GetFinalValue(finalValue, choice);
                            }
                            // The field's output goes to sb, and cancelProcess may be set by the
                            // writer.
                            WriteMetadataToFinalValue(itemField, localValue, sharedlocalValue, finalValue, sb, ref cancelProcess);
                        }
                    }
                }
                return (sb.Length == 0) ? string.Empty : sb.ToString();
            }
            catch (Exception ex)
            {
                // Logs the failure and falls through to the empty result.
                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_FOLDER_METADATA, ex.Message);
            }
            finally
            {
                // Puts the mask and user type back to the lookup defaults.
                m_SPUtility.DateTimeMask = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                m_SPUtility.UserValueType = m_Packager.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;

        }

        /// <summary>
        /// To retain users
        /// </summary>
        /// <param name="localValue"></param>
        /// <param name="itemField"></param>
        /// <param name="choice"></param>
        /// <returns></returns>
        private string RetainUsers(string localValue, SPField itemField, ref string choice)
        {
            // sb gathers one message line per rejected entry; sb1 gathers accepted entries to be
            // rejoined.
            StringBuilder sb = new StringBuilder();
            StringBuilder sb1 = new StringBuilder();
            char[] chars = { ';' };
            // Values are split on semicolons with empty pieces dropped, so "A;;B" yields A and B.
            string[] sharedlocalValue = localValue.Split(chars, StringSplitOptions.RemoveEmptyEntries);
            // Because && binds tighter than ||, this reads as a single choice with exactly one
            // entry, or any multiple choice. A single choice with several entries is returned
            // unchanged with choice empty.
            if (itemField.Type == Constants.CHOICE_TYPE && sharedlocalValue.Length == 1 || itemField.Type == Constants.MULTI_CHOICE_TYPE)
            {
                string shareValue, strLocalValue, loginName;
                foreach (string userValue in sharedlocalValue)
                {
                    // Each entry starts out marked as not found and is accepted only if one of the
                    // resolvers below changes the mark.
                    shareValue = Constants.SHARE_VALUE_NONE;
                    strLocalValue = userValue;
                    loginName = string.Empty;
                    // The resolvers are tried in order: IsLocalUser, then GetLocalUserValue, then
                    // SetChoice, which uses the loginName that IsLocalUser may have filled in.
                    if (IsLocalUser(userValue, true, ref strLocalValue, ref shareValue, ref loginName))
                    {
                        IsUserExist(userValue, strLocalValue);
                    }
                    else if (GetLocalUserValue(userValue, ref strLocalValue, ref shareValue))
                    {
                        IsUserExist(userValue, strLocalValue);
                    }
                    else
                    {
                        SetChoice(loginName, userValue, ref strLocalValue, ref shareValue);
                    }
                    // Not found and external entries each add a formatted message naming the field
                    // and value; any other mark means the entry is kept.
                    if (shareValue == Constants.SHARE_VALUE_NONE)
                    {
                        sb.AppendLine(string.Format(Constants.CHOICE_NOT_FOUND_FORMAT, itemField.DisplayName, strLocalValue));

                    }
                    else if (shareValue == Constants.SHARE_VALUE_EXTERNAL)
                    {
                        sb.AppendLine(string.Format(Constants.CHOICE_EXTERNAL_FORMAT, itemField.DisplayName, strLocalValue));
                    }
                    else
                    {
                        // Kept entries are appended with VALUE_SEPARATOR after each one.
                        sb1.Append(strLocalValue + Constants.VALUE_SEPARATOR);
                    }

                }
                // Trailing semicolons are trimmed. If VALUE_SEPARATOR is ";" and B of "A;B;C" is
                // external, the result is "A;C" with one message line for B. If nothing is kept,
                // the result is empty.
                localValue = sb1.ToString().TrimEnd(new char[] { ';' });
            }
            // choice is assigned on every path; it is empty when the branch above is skipped or
            // every entry is kept.
            choice = sb.ToString();
            return localValue;
        }

        /// <summary>
        /// To get metadata from Sharepoint and place it in log
        /// </summary>
        /// <param name="folder"></param>
        /// <param name="cancelProcess"></param>
        /// <returns></returns>
        private string GetSharePointMetadataForLog(SPFolder folder, ref Boolean cancelProcess)
        {
            // Builds folder log text from the SharePoint fields, reading the values from
            // m_ColumnValues.
            StringBuilder sb = new StringBuilder();
            try
            {
                // Unlike the list item log overload, only the export-columns setting gates this
                // one.
                if (m_Packager.Metadata.ExportSharePointColumns != ExportMetadataSource.None)
                {
                    CultureInfo cultureInfo = new CultureInfo(m_SourceWeb.Locale, false);

                    m_SPUtility.DateTimeMask = cultureInfo.DateTimeFormat.ShortDatePattern + Constants.DATE_TIME_SEPARATOR + cultureInfo.DateTimeFormat.LongTimePattern;
                    // The user value type is set to its default while the log text is built.
                    m_SPUtility.UserValueType = default(UserIDQueryType);
                    foreach (SPField itemField in m_FieldMap.SharePointFields.Keys)
                    {
                        // Fields with no entry in m_ColumnValues are skipped here, so a missing
                        // key does not throw.
                        if (itemField != null && m_ColumnValues.ContainsKey(itemField.InternalName))
                        {
                            ColumnValue mappingColumn = m_ColumnValues[itemField.InternalName];
                            string metadata = string.Empty;
                            string localShareMetadata = string.Empty, localValue = string.Empty, choice = string.Empty;
                            if (mappingColumn.Value != null)
                            {
                                localValue = itemField.RepairValue(mappingColumn.Value.ToString());
                            }
                            if (string.Equals(itemField.Type, Constants.CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase) || string.Equals(itemField.Type, Constants.MULTI_CHOICE_TYPE, StringComparison.InvariantCultureIgnoreCase))
                            {
                                localValue = RetainUsers(localValue, itemField, ref choice);
                            }
                            // Metadata is formatted only for a non-empty value, so an empty or
                            // fully filtered value adds no block. User collection below still runs
                            // for it.
                            if (!string.IsNullOrEmpty(localValue))
                            {
                                metadata = AssignFinalMetadata(folder, itemField, localValue, out localShareMetadata, AssignMetadataFrom.SharePoint);
                                metadata = GetFinalValue(metadata, choice);
                            }
                            try
                            {
                                // Same user collection as in the list item log path: blank names
                                // and names already present are skipped.
                                if (itemField.Type == Constants.USER_TYPE || itemField.Type == Constants.USER_MULTI_TYPE)
                                {
                                    if (m_FieldMap.UserFieldValues.ContainsKey(itemField))
                                    {
                                        StringCollection userCollection = m_FieldMap.UserFieldValues[itemField];
                                        string[] users = null;
                                        if (localValue.StartsWith(Constants.QUOTE) && localValue.EndsWith(Constants.QUOTE))
                                        {
                                            users = StringHelper.SplitQuotedValues(localValue);
                                        }
                                        else
                                        {
                                            users = localValue.Split(new string[] { Constants.VALUE_SEPARATOR }, StringSplitOptions.RemoveEmptyEntries);
                                        }
                                        foreach (String currentUser in users)
                                        {
                                            if (!String.IsNullOrEmpty(currentUser.Trim()) && !ContainsUser(userCollection, currentUser))
                                            {
                                                userCollection.Add(currentUser.Trim());
                                            }
                                        }
                                        users = null;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // A user collection error is logged and the field's block is still
                                // appended.
                                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_USER_COLLECTION, ex.Message);
                            }
                            if (metadata != string.Empty)
                            {
                                // Blocks after the first get an extra line break, leaving a blank
                                // line between them.
                                if (sb.Length > 0)
                                {
                                    sb.AppendLine();
                                }
                                sb.AppendLine(metadata);
                            }
                        }
                    }
                    // The user type is restored as soon as the loop ends; the finally block
                    // restores it again on every path.
                    m_SPUtility.UserValueType = m_Packager.Lookup.MetadataUserIDQueryType;
                }

                return (sb.Length == 0) ? string.Empty : sb.ToString();
            }
            catch (Exception ex)
            {
                // On failure the method logs and returns an empty string.
                Logger.GetInstance().WriteToLog(Constants.LOG_ERROR, Constants.METHOD_GET_FOLDER_METADATA_LOG, ex.Message);
            }
            finally
            {
                // Resets mask and user type to the lookup defaults.
                m_SPUtility.DateTimeMask = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                m_SPUtility.UserValueType = m_Packager.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;

        }

        /// <summary>
        /// Assigns the date to the list item
        /// </summary>
        /// <param name="listItem"></param>
        /// <param name="date"></param>
        private void AssignDate(SPListItem listItem, string date)
        {
            try
            {
                // A null list item is ignored and nothing is written.
                if (listItem != null)
                {
                    // The given text is written to the list item's DATE_FIELD through
                    // SetMetadataValue.
                    listItem.SetMetadataValue(Constants.DATE_FIELD, date);
                }
            }
            catch (Exception ex)
            {
                // Write failures are logged at exception level and not rethrown.
                Logger.GetInstance().WriteToLog(Constants.LOG_EXCEPTION, Constants.METHOD_ASSIGN_DATE, ex.Message);
            }

        }

        /// <summary>
        /// To Import file created and modified date
        /// </summary>
        /// <param name="file"></param>
        private void AssignFileCreatedModifiedDate(SPFile file)
        {
            string error = string.Empty;
            // The created date mapping is validated first; a non-empty error skips created date
            // handling and is recorded below.
            error = ValidateDateMapping(true, true);
            SPField createdField;
            SPField modifiedField;
            if (error == string.Empty)
            {
                // Nothing happens for the created date unless its import is enabled.
                if (m_Settings.MetadataSettings.ImportFileCreatedDate)
                {
                    string fileCreatedDate = string.Empty;
                    string importFileCreatedDateException = string.Empty;
                    bool bSyetmMetadata = false;
                    switch (m_Settings.MetadataSettings.FileCreatedDateOptions)
                    {
                        // With no update option the created date is cleared to DateTime.MinValue.
                        case SystemDateUpdateOptions.None:
                            m_fileCreatedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SourceValue:
                            createdField = null;
                            // The source value comes from the created system field, with the item
                            // value looked up by the field's lower-case internal name.
                            if (m_FieldMap.SystemFields.TryGetValue(Constants.CREATED_KEY, out createdField))
                            {
                                if (createdField != null && m_ItemValues[createdField.InternalName.ToLowerInvariant()] != null)
                                {
                                    try
                                    {
                                        // TryParse reports failure by returning false rather than
                                        // throwing, and it then sets the target to
                                        // DateTime.MinValue.
                                        DateTime.TryParse(m_ItemValues[createdField.InternalName.ToLowerInvariant()].ToString(), out m_SystemfilecreatedmodifiedteDate);
                                    }
                                    catch (Exception ex)
                                    {
                                        importFileCreatedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileCreatedDate + Constants.MSG_SEPARATOR + ex.Message + Constants.DATE_TIME_SEPARATOR + fileCreatedDate;
                                        m_fileCreatedDate = DateTime.MinValue;
                                        bSyetmMetadata = false;
                                    }
                                }
                            }
                            else
                            {
                                // With no created system field, the ticks of m_fileCreatedDate are
                                // reused and labelled UTC without any time conversion.
                                m_SystemfilecreatedmodifiedteDate = new DateTime(m_fileCreatedDate.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SpecificValue:
                            // A specific value is parsed from the setting's text with the lookup
                            // date and time mask.
                            m_fileCreatedDate = DateTime.MinValue;
                            fileCreatedDate = m_Settings.MetadataSettings.FileCreatedDate.ToString();
                            string chef6 = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                            try
                            {
                                // An all-blank mask falls back to a loose parse in the current
                                // culture; otherwise the text must match the trimmed mask exactly
                                // in the invariant culture.
                                if (chef6.Trim() == string.Empty)
                                {
                                    m_fileCreatedDate = DateTime.Parse(fileCreatedDate, CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    m_fileCreatedDate = DateTime.ParseExact(fileCreatedDate, chef6.Trim(), CultureInfo.InvariantCulture);
                                }
                            }
                            catch (Exception ex)
                            {
                                // A parse failure builds an error message holding the setting, the
                                // exception text and the value, and clears the date.
                                importFileCreatedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileCreatedDate + Constants.MSG_SEPARATOR + ex.Message + Constants.DATE_TIME_SEPARATOR + fileCreatedDate;
                                m_fileCreatedDate = DateTime.MinValue;
                                bSyetmMetadata = false;
                            }
                            break;
                        case SystemDateUpdateOptions.MetadataColumn:
                            m_fileCreatedDate = DateTime.MinValue;
                            // The metadata-column option needs a current document row and a column
                            // whose name is the FileCreatedDate setting.
                            if (m_docData != null)
                            {
                                if (m_docTable.Columns.Contains(m_Settings.MetadataSettings.FileCreatedDate))
                                {
                                    // The cell's string form is parsed with the same mask rules as
                                    // the specific-value option.
                                    fileCreatedDate = m_docData[m_Settings.MetadataSettings.FileCreatedDate].ToString();
                                    string chef8 = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                                    try
                                    {
                                        if (chef8.Trim() == string.Empty)
                                        {
                                            m_fileCreatedDate = DateTime.Parse(fileCreatedDate, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            m_fileCreatedDate = DateTime.ParseExact(fileCreatedDate, chef8.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        importFileCreatedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileCreatedDate + Constants.MSG_SEPARATOR + ex.Message + Constants.DATE_TIME_SEPARATOR + fileCreatedDate;
                                        m_fileCreatedDate = DateTime.MinValue;
                                        bSyetmMetadata = false;
                                    }
                                }
                                else
                                {
                                    // A missing column and a missing row each leave their own
                                    // message, which makes the fallback below run.
                                    importFileCreatedDateException = Constants.MSG_COLUMN_PREFIX + m_Settings.MetadataSettings.FileCreatedDate + Constants.MSG_COLUMN_MISSING;
                                }
                            }
                            else
                            {
                                importFileCreatedDateException = Constants.MSG_NO_CREATED_DATA;
                            }
                            break;
                    }
                    // Any message recorded above triggers the fallback, which is tried only when a
                    // column mapping template is set.
                    if (!string.IsNullOrEmpty(importFileCreatedDateException))
                    {
                        if (m_Settings != null && m_Packager.Lookup.ColumnMappingTemplate != string.Empty)
                        {
                            // An alternate date other than the current-date option is parsed in
                            // the current culture; if that succeeds, the message becomes
                            // informational.
                            if (!string.Equals(m_Settings.MetadataSettings.AlternateFileCreatedDate, Constants.CURRENT_DATE_OPTION, StringComparison.InvariantCultureIgnoreCase))
                            {
                                try
                                {
                                    m_fileCreatedDate = DateTime.Parse(m_Settings.MetadataSettings.AlternateFileCreatedDate, CultureInfo.CurrentCulture);
                                    bSyetmMetadata = true;
                                    importFileCreatedDateException = Constants.MSG_USING_DATE_PREFIX + m_Settings.MetadataSettings.AlternateFileCreatedDate + Constants.MSG_CREATED_DATE_SUFFIX;
                                }
                                catch (Exception ex1)
                                {
                                    bSyetmMetadata = false;
                                    // If the alternate date also fails to parse, the message names
                                    // both failures and stays an error.
                                    importFileCreatedDateException = Constants.MSG_ALTERNATE_CREATED_FAILED + ex1.Message + Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.AlternateFileCreatedDate + Constants.MSG_ALTERNATE_CREATED_SUFFIX;
                                }
                            }
                            else
                            {
                                // With the current-date option, only an informational message
                                // naming the current time is built here, marked as a fallback.
                                importFileCreatedDateException = Constants.MSG_USING_DATE_PREFIX + DateTime.Now.ToString() + Constants.MSG_CREATED_DATE_SUFFIX;
                                bSyetmMetadata = true;
                            }
                        }
                        if (!string.IsNullOrEmpty(importFileCreatedDateException))
                        {
                            // A successful fallback is recorded as plain log text with the
                            // exception flag off; otherwise the flag is set and the text is
                            // prefixed through GetFinalValue.
                            if (bSyetmMetadata)
                            {
                                bIsFileCreatedDateException = false;
                                ErrLogFileCreatedDate = importFileCreatedDateException;
                            }
                            else
                            {
                                bIsFileCreatedDateException = true;
                                ErrLogFileCreatedDate = GetFinalValue(Constants.CREATED_DATE_ERROR, importFileCreatedDateException);
                            }
                        }
                    }
                }
            }
            else
            {
                // A mapping validation error is itself recorded as a created date error.
                bIsFileCreatedDateException = true;
                ErrLogFileCreatedDate = GetFinalValue(Constants.CREATED_DATE_ERROR, error);
            }
            // The modified date goes through the same validation, option switch and fallback as
            // the created date, using its own fields and messages.
            error = ValidateDateMapping(true, false);
            if (error == string.Empty)
            {
                if (m_Settings.MetadataSettings.ImportFileModifiedDate)
                {
                    string fileModifiedDate1 = string.Empty;
                    string importFileModifiedDateException = string.Empty;
                    bool bSyetmMetadata1 = false;
                    switch (m_Settings.MetadataSettings.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.None:
                            m_filemodifiedDate = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SourceValue:
                            modifiedField = null;
                            // The source value comes from the modified system field, parsed into
                            // m_SystemfilemodifiedDate; text that does not parse gives
                            // DateTime.MinValue.
                            if (m_FieldMap.SystemFields.TryGetValue(Constants.MODIFIED_KEY, out modifiedField))
                            {
                                if (modifiedField != null && m_ItemValues[modifiedField.InternalName.ToLowerInvariant()] != null)
                                {
                                    try
                                    {
                                        DateTime.TryParse(m_ItemValues[modifiedField.InternalName.ToLowerInvariant()].ToString(), out m_SystemfilemodifiedDate);
                                    }
                                    catch (Exception ex)
                                    {
                                        importFileModifiedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileModifiedDate + Constants.MSG_SEPARATOR + ex.Message + Constants.DATE_TIME_SEPARATOR + fileModifiedDate1;
                                        m_filemodifiedDate = DateTime.MinValue;
                                        bSyetmMetadata1 = false;
                                    }
                                }
                            }
                            else
                            {
                                // With no modified system field, the ticks of m_filemodifiedDate
                                // are relabelled UTC without conversion.
                                m_SystemfilemodifiedDate = new DateTime(m_filemodifiedDate.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.SpecificValue:
                            m_filemodifiedDate = DateTime.MinValue;
                            // The specific modified value is read as text and parsed with the
                            // lookup mask, or loosely when the mask is blank.
                            fileModifiedDate1 = m_Settings.MetadataSettings.FileModifiedDate;
                            string csx = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                            try
                            {
                                if (csx.Trim() == string.Empty)
                                {
                                    m_filemodifiedDate = DateTime.Parse(fileModifiedDate1, CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    m_filemodifiedDate = DateTime.ParseExact(fileModifiedDate1, csx.Trim(), CultureInfo.InvariantCulture);
                                }
                            }
                            catch (Exception ex1)
                            {
                                importFileModifiedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileModifiedDate + Constants.MSG_SEPARATOR + ex1.Message + Constants.DATE_TIME_SEPARATOR + fileModifiedDate1;
                                m_filemodifiedDate = DateTime.MinValue;
                                bSyetmMetadata1 = false;

                            }
                            break;
                        case SystemDateUpdateOptions.MetadataColumn:
                            m_filemodifiedDate = DateTime.MinValue;
                            if (m_docData != null)
                            {
                                // The metadata-column option reads the column named by the
                                // FileModifiedDate setting from the current document row.
                                if (m_docTable.Columns.Contains(m_Settings.MetadataSettings.FileModifiedDate))
                                {
                                    fileModifiedDate1 = m_docData[m_Settings.MetadataSettings.FileModifiedDate].ToString();
                                    string datetimemask9 = m_Packager.Lookup.DateFormat + Constants.DATE_TIME_SEPARATOR + m_Packager.Lookup.TimeFormat;
                                    try
                                    {
                                        if (datetimemask9.Trim() == string.Empty)
                                        {
                                            m_filemodifiedDate = DateTime.Parse(fileModifiedDate1, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            m_filemodifiedDate = DateTime.ParseExact(fileModifiedDate1, datetimemask9.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        importFileModifiedDateException = Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.FileModifiedDate + Constants.MSG_SEPARATOR + ex.Message + Constants.DATE_TIME_SEPARATOR + fileModifiedDate1;
                                        m_filemodifiedDate = DateTime.MinValue;
                                        bSyetmMetadata1 = false;

                                    }
                                }
                                else
                                {
                                    // A missing column and a missing row each leave a message that
                                    // leads into the fallback.
                                    importFileModifiedDateException = Constants.MSG_COLUMN_PREFIX + m_Settings.MetadataSettings.FileModifiedDate + Constants.MSG_COLUMN_MISSING;
                                }
                            }
                            else
                            {
                                importFileModifiedDateException = Constants.MSG_NO_MODIFIED_DATA;
                            }
                            break;
                    }
                    if (!string.IsNullOrEmpty(importFileModifiedDateException))
                    {
                        // The fallback runs only when a column mapping template is set; without
                        // one, the message is recorded as an error.
                        if (m_Settings != null && m_Packager.Lookup.ColumnMappingTemplate != string.Empty)
                        {
                            if (!string.Equals(m_Settings.MetadataSettings.AlternateFileModifiedDate, Constants.CURRENT_DATE_OPTION, StringComparison.InvariantCultureIgnoreCase))
                            {
                                try
                                {
                                    m_filemodifiedDate = DateTime.Parse(m_Settings.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                    bSyetmMetadata1 = true;
                                    importFileModifiedDateException = Constants.MSG_USING_DATE_PREFIX + m_Settings.MetadataSettings.AlternateFileModifiedDate + Constants.MSG_MODIFIED_DATE_SUFFIX;
                                }
                                catch (Exception ex2)
                                {
                                    bSyetmMetadata1 = false;
                                    importFileModifiedDateException = Constants.MSG_ALTERNATE_MODIFIED_FAILED + ex2.Message + Constants.MSG_INVALID_DATE_PREFIX + m_Settings.MetadataSettings.AlternateFileModifiedDate + Constants.MSG_ALTERNATE_MODIFIED_SUFFIX;
                                }
                            }
                            else
                            {
                                // The current-date option gives an informational message with its
                                // own suffix constant.
                                importFileModifiedDateException = Constants.MSG_USING_DATE_PREFIX + DateTime.Now.ToString() + Constants.MSG_CURRENT_MODIFIED_SUFFIX;
                                bSyetmMetadata1 = true;
                            }
                        }
                        if (!string.IsNullOrEmpty(importFileModifiedDateException))
                        {
                            // A successful fallback records the informational text, clears the
                            // flag and returns from the method.
                            if (bSyetmMetadata1)
                            {
                                bIsFileModifiedDateException = false;
                                ErrLogFileModifiedDate = importFileModifiedDateException;
                                return;
                            }

                            // Without a successful fallback, the modified date error flag is set
                            // and the message is prefixed through GetFinalValue.
                            bIsFileModifiedDateException = true;
                            ErrLogFileModifiedDate = GetFinalValue(Constants.MODIFIED_DATE_ERROR, importFileModifiedDateException);
                        }
                    }
                }
            }
            else
            {
                // A validation error for the modified mapping is recorded as a modified date
                // error.
                bIsFileModifiedDateException = true;
                ErrLogFileModifiedDate = GetFinalValue(Constants.MODIFIED_DATE_ERROR, error);
            }
        }
    }
}
