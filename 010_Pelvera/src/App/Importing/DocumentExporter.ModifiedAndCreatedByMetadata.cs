using System;
using System.Collections.Generic;
using System.Globalization;
using Content;
using Export.Data;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;

namespace App.Importing
{
    /// <summary>
    /// Defines the metadata of files and folders while importing the files from the file system.
    /// </summary>
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Evaluate the Modified on properties to the SharePoint Files.
        /// </summary>
        ///
        /// <param name="columnsMapping">a dictionary object holding the file metadata.</param>
        ///
        /// <param name="fileIdentity">the identity of the destination file.</param>
        ///
        /// <param name="contentFile">the file whose properties are read.</param>
        ///
        /// <param name="filePath">a string value, that indicates the path of the source file.</param>
        ///
        /// <returns>The property value.</returns>
        private DKPropertyValue BuildModifiedDateMetadata(Dictionary<string, object> columnsMapping, FileIdentity fileIdentity, ContentFile contentFile, string filePath)
        {
            // isDefaultApplied decides where a final message goes: true sends it to MessageToTake
            // as a note that a fallback date was used, false sends it to ExceptionMessage as an
            // error.
            bool isDefaultApplied = false;
            string message = string.Empty;

            // modifiedDate becomes CurrentValue. It keeps DateTime.Now when the profile is null,
            // when the status text reports a problem, when ImportFileModifiedDate is off, and in
            // the Constant case, which writes only utcModifiedDate, unless the alternate-date
            // fallback below replaces it; the other cases start from or fall back to
            // DateTime.MinValue.
            DateTime modifiedDate = DateTime.Now;
            // utcModifiedDate becomes ResolvedValue and stays DateTime.MinValue unless the
            // Constant case reads a file date or the UpdateObject case parses the file's
            // last-modified time.
            DateTime utcModifiedDate = DateTime.MinValue;
            FileIdentity identity = null;
            DKPropertyValue propertyValue = null;
            Dictionary<string, object> mapping = null;
            ContentFile file = null;
            string path = string.Empty;
            try
            {
                // Created first inside the try; the assignments after the catch fill CurrentValue
                // and ResolvedValue whether or not a later step throws.
                propertyValue = new DKPropertyValue();
                mapping = columnsMapping;
                path = filePath;
                file = contentFile;
                identity = fileIdentity;
                // PreviousValue is given the caption text from FileModifiedDateCaption, not an
                // earlier date.
                propertyValue.PreviousValue = ImportMessages.FileModifiedDateCaption();

                // Without a setting profile nothing below runs, and the result carries
                // DateTime.Now and DateTime.MinValue with no message.
                if (this._settingProfile != null)
                {
                    // A non-empty text from BuildDateStatusText(true, false) skips every option
                    // and is reported through ExceptionMessage in the else branch at the end of
                    // this block.
                    message = BuildDateStatusText(true, false);
                    if (string.IsNullOrEmpty(message))
                    {
                        // With ImportFileModifiedDate off, no option is evaluated and no message
                        // is set, so the starting dates are returned unchanged.
                        if (this._settingProfile.MetadataSettings.ImportFileModifiedDate == true)
                        {
                            DateTime fileDate;
                            string value = string.Empty;
                            // Each case leaves its error text in message; an empty message after
                            // the switch means the case succeeded or had nothing to report, and an
                            // option value with no case leaves the starting dates.
                            switch (this._settingProfile.MetadataSettings.FileModifiedDateOptions)
                            {
                                // SystemDate sets CurrentValue to DateTime.MinValue with no
                                // message, so no fallback runs for it.
                                case SystemDateUpdateOptions.SystemDate:
                                    modifiedDate = DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.Constant:
                                    // ReadFileDate fills fileDate through the ref argument from
                                    // the file at path, using the FileModifiedDate setting, and
                                    // returns an empty string on success.
                                    fileDate = DateTime.MinValue;
                                    // When Method equals the DemoEdition text no file is read; the
                                    // demo message counts as an error and sends the flow into the
                                    // alternate-date fallback.
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        message = ReadFileDate(path, this._settingProfile.MetadataSettings.FileModifiedDate, ref fileDate);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileModifiedDateConstant();
                                    }
                                    // Only the UTC copy is stored, so CurrentValue keeps
                                    // DateTime.Now here. ToUniversalTime treats a Local or
                                    // Unspecified fileDate as local time: 10:00 read on a machine
                                    // at UTC+2 becomes 08:00 UTC, while a value of kind Utc is
                                    // kept as it is.
                                    if (message == string.Empty)
                                    {
                                        utcModifiedDate = fileDate.ToUniversalTime();
                                    }
                                    break;
                                case SystemDateUpdateOptions.Mapped:
                                    // Reset first, so a null or empty mapping leaves
                                    // DateTime.MinValue with no message and therefore no fallback.
                                    modifiedDate = DateTime.MinValue;

                                    if (mapping != null && mapping.Count > 0)
                                    {
                                        // The lookup key is the FileModifiedDate setting
                                        // lower-cased with the current culture; a match depends on
                                        // the dictionary's comparer accepting that form.
                                        if (mapping.ContainsKey(this._settingProfile.MetadataSettings.FileModifiedDate.ToLower()))
                                        {
                                            // The stored object is turned into text with ToString
                                            // and then parsed below.
                                            value = mapping[this._settingProfile.MetadataSettings.FileModifiedDate.ToLower()].ToString();
                                        }
                                        else
                                        {
                                            // A missing column still gets a value, the current
                                            // time as text, and the message is set, so the
                                            // fallback block runs afterwards even if that text
                                            // parses.
                                            value = DateTime.Now.ToString();
                                            message = ImportMessages.NoMappedColumn() + this._settingProfile.MetadataSettings.FileModifiedDate + ImportMessages.NoMappedColumnUseDefault();
                                        }

                                        // The expected pattern is DateFormat, then the
                                        // DateTimeSeparator text, then TimeFormat; it is trimmed
                                        // before use, and only a pattern that trims to nothing
                                        // switches to the culture-based parse.
                                        string mappedFormat = DateFormat + ImportMessages.DateTimeSeparator() + TimeFormat;
                                        // A whitespace-only value counts as empty and yields the
                                        // empty-value message instead of a parse attempt.
                                        bool isMappedValueEmpty = string.IsNullOrEmpty(value.Trim());
                                        if (!isMappedValueEmpty)
                                        {
                                            try
                                            {
                                                if (mappedFormat.Trim() == "")
                                                {
                                                    // With no pattern, DateTime.Parse reads the value by
                                                    // the current culture's rules, so the same text can
                                                    // give different dates on machines with different
                                                    // regional settings.
                                                    modifiedDate = DateTime.Parse(value, CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    // ParseExact with the invariant culture needs the
                                                    // value to match the trimmed pattern exactly,
                                                    // including the separator; extra text or a different
                                                    // field order throws FormatException, which the
                                                    // catch below handles.
                                                    modifiedDate = DateTime.ParseExact(value, mappedFormat.Trim(), CultureInfo.InvariantCulture);
                                                }

                                            }
                                            catch (Exception ex)
                                            {
                                                // A failed parse records the exception text, the
                                                // column setting and the raw value in message and
                                                // resets the date, which triggers the fallback
                                                // below.
                                                message = ImportMessages.InvalidDateTime() + ex.Message + ImportMessages.WithMappedColumn() + this._settingProfile.MetadataSettings.FileModifiedDate + ImportMessages.WithMappedColumnValue() + value + ImportMessages.UseSystemDateTime();
                                                modifiedDate = DateTime.MinValue;
                                            }
                                        }
                                        else
                                        {
                                            // An empty mapped value leaves DateTime.MinValue and
                                            // sets a message, so the fallback runs.
                                            message = ImportMessages.EmptyValueUseSystemDateTime();
                                        }
                                    }
                                    break;
                                case SystemDateUpdateOptions.PinnedConstant:
                                    try
                                    {
                                        // PinnedConstant parses the FileModifiedDate setting text
                                        // itself as a date by the current culture; no file or
                                        // mapping is consulted.
                                        modifiedDate = DateTime.Parse(this._settingProfile.MetadataSettings.FileModifiedDate, CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception ex)
                                    {
                                        modifiedDate = DateTime.MinValue;
                                        message = ImportMessages.InvalidDateTime() + ex.Message + ImportMessages.WithConstantValue() + this._settingProfile.MetadataSettings.FileModifiedDate + ImportMessages.UseSystemDateTime();
                                    }
                                    break;
                                case SystemDateUpdateOptions.SetFromDataset:
                                    modifiedDate = DateTime.MinValue;
                                    // value is cleared because ReadCustomProperty fills it through
                                    // ref and the emptiness test below reads it even when the read
                                    // failed.
                                    value = string.Empty;
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        // ReadCustomProperty reads the custom property named by
                                        // FileModifiedDate from the source file at path and
                                        // returns error text, empty on success.
                                        message = ReadCustomProperty(path, this._settingProfile.MetadataSettings.FileModifiedDate, ref value);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileModifiedDate();
                                    }
                                    bool isPropertyValueEmpty = string.IsNullOrEmpty(value.Trim());

                                    // Parsing happens only after a clean read of a non-empty
                                    // value; an empty property with no error leaves
                                    // DateTime.MinValue and no message, so unlike the Mapped case
                                    // no fallback runs.
                                    if (string.IsNullOrEmpty(message) && !isPropertyValueEmpty)
                                    {
                                        // Same pattern rule as the Mapped case: DateFormat,
                                        // separator and TimeFormat, with the culture-based parse
                                        // only when the whole pattern trims to nothing.
                                        string propertyFormat = DateFormat + ImportMessages.DateTimeSeparator() + TimeFormat;
                                        try
                                        {
                                            if (propertyFormat.Trim() == "")
                                            {
                                                modifiedDate = DateTime.Parse(value, CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                modifiedDate = DateTime.ParseExact(value, propertyFormat.Trim(), CultureInfo.InvariantCulture);
                                            }

                                        }
                                        catch (Exception ex)
                                        {
                                            // The message uses the same layout as the Mapped case,
                                            // naming the property setting and the raw value.
                                            message = ImportMessages.InvalidDateTime() + ex.Message + ImportMessages.WithMappedColumn() + this._settingProfile.MetadataSettings.FileModifiedDate + ImportMessages.WithMappedColumnValue() + value + ImportMessages.UseSystemDateTime();
                                            modifiedDate = DateTime.MinValue;
                                        }
                                    }

                                    break;
                                case SystemDateUpdateOptions.UpdateObject:
                                    string sourceColumn = string.Empty;
                                    try
                                    {
                                        // An exception from this call or from reading the file's
                                        // time below is caught and turned into an invalid-date
                                        // message.
                                        identity.GetLastModified().ToString();
                                        // The timestamp is round-tripped through its invariant
                                        // round-trip string form, which keeps any offset, and is
                                        // then adjusted to UTC. A value with no offset is read as UTC.
                                        if (!DateTime.TryParse(file.GetTimeLastModified().ToString("o", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out modifiedDate))
                                        {
                                            // When TryParse fails it sets modifiedDate to
                                            // default(DateTime), which is DateTime.MinValue; the
                                            // failure is logged with the file name, but message
                                            // stays empty, so no fallback runs.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.NoMappedDate(), new object[] { ImportMessages.FileModifiedDateLabel(), file.GetName() });
                                        }
                                        else
                                        {
                                            // On success CurrentValue and ResolvedValue carry the
                                            // same UTC time.
                                            utcModifiedDate = modifiedDate;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // Any exception in the timestamp steps becomes an
                                        // invalid-date message and resets the date, which sends
                                        // the flow into the fallback.
                                        message = ImportMessages.InvalidDateTime() + ex.Message + ImportMessages.WithMappedColumn() + sourceColumn + ImportMessages.UseSystemDateTime();
                                        modifiedDate = DateTime.MinValue;
                                    }
                                    break;
                            }

                            // Error text from the switch is logged, then the
                            // AlternateFileModifiedDate setting decides the fallback: the
                            // NoneOption text, compared without regard to case, keeps the current
                            // date, and any other text is parsed as a date.
                            if (!string.IsNullOrEmpty(message))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileModifiedDateError(), message);
                                if (!string.Equals(this._settingProfile.MetadataSettings.AlternateFileModifiedDate, ImportMessages.NoneOption(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The date is cleared before parsing, so a failed alternate
                                    // leaves DateTime.MinValue rather than the value from the
                                    // failed case.
                                    modifiedDate = DateTime.MinValue;
                                    try
                                    {
                                        modifiedDate = DateTime.Parse(this._settingProfile.MetadataSettings.AlternateFileModifiedDate, CultureInfo.CurrentCulture);
                                        // Clearing message on success lets the check below replace
                                        // it with the default-applied note.
                                        message = string.Empty;
                                    }
                                    catch (Exception ex)
                                    {
                                        modifiedDate = DateTime.MinValue;
                                        // A bad alternate leaves isDefaultApplied false, so its
                                        // message ends up as an error in ExceptionMessage.
                                        message = ImportMessages.InvalidDateTime() + ex.Message + ImportMessages.WithMappedColumn() + this._settingProfile.MetadataSettings.AlternateFileModifiedDate + ImportMessages.UseSystemDateTime();
                                    }
                                    if (string.IsNullOrEmpty(message))
                                    {
                                        // Example: an unparsable mapped value followed by an
                                        // alternate that parses ends here, with CurrentValue set
                                        // to the alternate date and the SetDefaultData note stored
                                        // in MessageToTake.
                                        message = ImportMessages.SetDefaultData() + this._settingProfile.MetadataSettings.AlternateFileModifiedDate + ImportMessages.SetDefaultDataEnd();
                                        isDefaultApplied = true;
                                    }
                                }
                                else
                                {
                                    // With no alternate the note names today's short date and is
                                    // marked as applied, while modifiedDate itself is not changed
                                    // here and keeps what the case left.
                                    isDefaultApplied = true;
                                    message = ImportMessages.SetDefaultData() + DateTime.Now.ToShortDateString() + ImportMessages.SetDefaultDataEnd();
                                }
                            }


                            // Routing rule shared by the builders: a fallback that took effect
                            // produces a note in MessageToTake, and any other message becomes
                            // ExceptionMessage prefixed with NoDefault through CombinePath.
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (isDefaultApplied)
                                {
                                    propertyValue.MessageToTake = message;
                                }
                                else
                                {
                                    propertyValue.ExceptionMessage = CombinePath(ImportMessages.NoDefault(), message);
                                }
                            }
                        }
                    }
                    else
                    {
                        // The status text from BuildDateStatusText is reported as an error, and
                        // the starting dates are returned.
                        propertyValue.ExceptionMessage = CombinePath(ImportMessages.NoDefault(), message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Only logged: the caller still receives propertyValue with whatever dates had
                // been set before the exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileModifiedDateError(), ex.Message);
            }
            // CurrentValue holds the date the cases produced, possibly DateTime.MinValue or
            // DateTime.Now, and ResolvedValue the UTC date or DateTime.MinValue.
            propertyValue.CurrentValue = modifiedDate;
            propertyValue.ResolvedValue = utcModifiedDate;
            return propertyValue;
        }

        /// <summary>
        /// Evaluate the Created by properties to the SharePoint Files.
        /// </summary>
        ///
        /// <param name="columnsMapping">a dictionary object holding the file metadata.</param>
        ///
        /// <param name="fileIdentity">the identity of the destination file.</param>
        ///
        /// <param name="filePath">a string value, that indicates the path of the source file.</param>
        ///
        /// <returns>The property value.</returns>
        private DKPropertyValue BuildCreatedByMetadata(Dictionary<string, object> columnsMapping, FileIdentity fileIdentity, string filePath)
        {
            // Decides whether the final message is a fallback note in MessageToTake or an error in
            // ExceptionMessage.
            bool isDefaultApplied = false;
            string message = string.Empty;
            string userName = string.Empty;
            // userId starts as the UnknownUser marker; every check below compares against this
            // marker and UnknownGroup, so any path that does not resolve a user keeps the
            // fallbacks in play.
            string userId = ImportMessages.UnknownUser();
            // resolvedValue is filled through ref by whichever lookup runs last and becomes
            // ResolvedValue.
            string resolvedValue = string.Empty;
            Dictionary<string, object> mapping = null;
            DKPropertyValue propertyValue = null;
            FileIdentity identity = null;
            string path = string.Empty;
            try
            {
                propertyValue = new DKPropertyValue();
                identity = fileIdentity;
                mapping = columnsMapping;
                path = filePath;
                // PreviousValue carries the created-by caption text.
                propertyValue.PreviousValue = ImportMessages.FileCreatedByCaption();

                if (this._settingProfile != null)
                {
                    // BuildByStatusText is called with true, true here, while the modified-by
                    // builder passes true, false; any text it returns skips the options and
                    // becomes an error.
                    message = BuildByStatusText(true, true);
                    if (string.IsNullOrEmpty(message))
                    {
                        // With ImportFileCreatedBy off, the unknown-user marker is returned with
                        // no message.
                        if (this._settingProfile.MetadataSettings.ImportFileCreatedBy == true)
                        {
                            // defaultMessage holds the text of the latest fallback attempt and,
                            // when non-empty, replaces message just before routing.
                            string defaultMessage = string.Empty;
                            switch (this._settingProfile.MetadataSettings.FileCreatedByOptions)
                            {
                                // SystemUser resolves nothing: userId stays the UnknownUser marker
                                // and userName empty, so the not-in-site message and the fallbacks
                                // below run with an empty name.
                                case SystemUserUpdateOptions.SystemUser:
                                    userName = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.Constant:
                                    userName = this._settingProfile.MetadataSettings.FileCreatedBy;
                                    // GetUserId on the destination's web looks up the login name
                                    // from the setting and writes resolvedValue through ref; its
                                    // return is compared with the UnknownUser and UnknownGroup
                                    // markers below.
                                    userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    break;
                                case SystemUserUpdateOptions.PinnedConstant:
                                    // The setting is treated as an expression and expanded by
                                    // ProcessRenameExpression with the mapping and path; its out
                                    // message replaces message, but the lookup below runs on the
                                    // expanded name whether or not that message is empty.
                                    userName = ProcessRenameExpression(this._settingProfile.MetadataSettings.FileCreatedBy, mapping, path, out message);
                                    userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    break;
                                case SystemUserUpdateOptions.Mapped:
                                    // A null or empty mapping sets no message and leaves userId
                                    // unknown, so the not-in-site message with an empty name
                                    // follows.
                                    if (mapping != null && mapping.Count > 0)
                                    {
                                        // The column key is the lower-cased FileCreatedBy setting;
                                        // a missing column sets a message and skips the lookup.
                                        if (mapping.ContainsKey(this._settingProfile.MetadataSettings.FileCreatedBy.ToLower()))
                                        {
                                            userName = mapping[this._settingProfile.MetadataSettings.FileCreatedBy.ToLower()].ToString();
                                            userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                        }
                                        else
                                        {
                                            message = ImportMessages.NoMappedColumnFileCreatedBy() + this._settingProfile.MetadataSettings.FileCreatedBy + ImportMessages.NoMappedColumnUseDefault();
                                        }
                                    }
                                    break;
                                case SystemUserUpdateOptions.SetFromDataset:
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        // The user name is read from a custom property of the
                                        // source file named by FileCreatedBy.
                                        message = ReadCustomProperty(path, this._settingProfile.MetadataSettings.FileCreatedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileCreatedBy();
                                    }

                                    // The lookup runs only after a clean read of a non-empty name;
                                    // otherwise userId stays unknown.
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    }

                                    break;
                                case SystemUserUpdateOptions.UpdateObject:
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        // UpdateObject reads the name through ReadDocumentProperty
                                        // instead of ReadCustomProperty; the demo check and the
                                        // guarded lookup match the dataset case.
                                        message = ReadDocumentProperty(path, this._settingProfile.MetadataSettings.FileCreatedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileCreatedBy();
                                    }

                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    }
                                    break;
                            }

                            // When no case reported an error, an unresolved id is turned into a
                            // user or group not-in-site message and logged; an error from a case
                            // is logged as it stands. The text is kept for routing unless a
                            // fallback note replaces it.
                            if (string.IsNullOrEmpty(message))
                            {
                                if (userId == ImportMessages.UnknownUser())
                                {
                                    message = ImportMessages.UserNotInSite() + userName + ImportMessages.CreatedByNotInSiteEnd();
                                }
                                else if (userId == ImportMessages.UnknownGroup())
                                {
                                    message = ImportMessages.GroupNotInSite() + userName + ImportMessages.CreatedByNotInSiteEnd();
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileCreatedByError(), message);
                                }
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileCreatedByError(), message);
                            }

                            // First fallback, used only while the id is still unresolved.
                            if (userId == ImportMessages.UnknownUser() || userId == ImportMessages.UnknownGroup())
                            {
                                // The check uses the created-by alternate type.
                                if (this._settingProfile.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.Constant)
                                {
                                    // For a Constant alternate type the note is built from Path
                                    // and marked as applied, but userId is not changed here, so
                                    // the second fallback below still runs.
                                    message = ImportMessages.SetDefaultData() + Path + ImportMessages.SetDefaultCreatedByEnd();
                                    isDefaultApplied = true;
                                }
                                else
                                {
                                    // Otherwise the AlternateFileCreatedBy setting is resolved
                                    // through ResolveUserId; the note is prepared in
                                    // defaultMessage and marked as applied only when that lookup
                                    // resolves.
                                    userId = ResolveUserId(identity, this._settingProfile.MetadataSettings.AlternateFileCreatedBy, ref resolvedValue);
                                    defaultMessage = ImportMessages.SetDefaultData() + this._settingProfile.MetadataSettings.AlternateFileCreatedBy + ImportMessages.SetDefaultCreatedByEnd();
                                    if (userId != ImportMessages.UnknownUser() && userId != ImportMessages.UnknownGroup())
                                    {
                                        isDefaultApplied = true;
                                    }
                                }
                            }

                            // Second fallback: ResolveMappedUser gets the original userName and
                            // the created-by caption, and its out message always replaces
                            // defaultMessage, even when empty.
                            if (userId == ImportMessages.UnknownUser() || userId == ImportMessages.UnknownGroup())
                            {
                                string mappedMessage = "";
                                userId = ResolveMappedUser(identity, out mappedMessage, userName, ImportMessages.FileCreatedByCaption(), ref resolvedValue);
                                defaultMessage = mappedMessage;
                                if (userId != ImportMessages.UnknownUser() && userId != ImportMessages.UnknownGroup())
                                {
                                    // isDefaultApplied can already be true from the Constant
                                    // alternate branch, so a failed lookup here does not reset it.
                                    isDefaultApplied = true;
                                }
                            }

                            // defaultMessage, when set, wins over the earlier error. Example: an
                            // unknown mapped user whose alternate resolves through ResolveUserId
                            // ends with that id in CurrentValue and the SetDefaultData note in
                            // MessageToTake.
                            if (!string.IsNullOrEmpty(defaultMessage))
                            {
                                message = defaultMessage;
                            }
                            // With nothing applied, the message is reported as an error prefixed
                            // with CreatedByNoDefault.
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (isDefaultApplied)
                                {
                                    propertyValue.MessageToTake = message;
                                }
                                else
                                {
                                    propertyValue.ExceptionMessage = CombinePath(ImportMessages.CreatedByNoDefault(), message);
                                }
                            }
                        }
                    }
                    else
                    {
                        propertyValue.ExceptionMessage = CombinePath(ImportMessages.CreatedByNoDefault(), message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged only; the unknown marker or the id resolved so far is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileCreatedByError(), ex.Message);
            }

            // CurrentValue holds the user id text or a marker, and ResolvedValue what the last
            // lookup wrote through ref.
            propertyValue.CurrentValue = userId;
            propertyValue.ResolvedValue = resolvedValue;
            return propertyValue;
        }

        /// <summary>
        /// Evaluate the Modified by properties to the SharePoint Files.
        /// </summary>
        ///
        /// <param name="columnsMapping">a dictionary object holding the file metadata.</param>
        ///
        /// <param name="contentFile">the file whose properties are read.</param>
        ///
        /// <param name="filePath">a string value, that indicates the path of the source file.</param>
        ///
        /// <returns>The property value.</returns>
        private DKPropertyValue BuildModifiedByMetadata(Dictionary<string, object> columnsMapping, ContentFile contentFile, string filePath)
        {
            bool isDefaultApplied = false;
            string message = string.Empty;
            string userName = string.Empty;
            // As in the created-by builder, userId starts as the UnknownUser marker that drives
            // both fallbacks.
            string userId = ImportMessages.UnknownUser();
            string resolvedValue = string.Empty;
            Dictionary<string, object> mapping = null;
            DKPropertyValue propertyValue = null;
            FileIdentity identity = null;
            ContentFile file = null;
            string path = string.Empty;
            try
            {
                propertyValue = new DKPropertyValue();
                mapping = columnsMapping;
                file = contentFile;
                path = filePath;
                // The destination identity comes from the content file, so a null contentFile ends
                // in the outer catch with userId still the unknown marker.
                identity = file.GetFileIdentity();
                propertyValue.PreviousValue = ImportMessages.FileModifiedByCaption();

                if (this._settingProfile != null)
                {
                    // The modified-by status text is requested with true, false; any text it
                    // returns skips the options and becomes an error.
                    message = BuildByStatusText(true, false);
                    if (string.IsNullOrEmpty(message))
                    {
                        // With ImportFileModifiedBy off, nothing is evaluated and the unknown
                        // marker is returned with no message.
                        if (this._settingProfile.MetadataSettings.ImportFileModifiedBy == true)
                        {
                            string defaultMessage = string.Empty;
                            // The cases mirror the created-by builder, reading the FileModifiedBy
                            // setting, and add a Default case.
                            switch (this._settingProfile.MetadataSettings.FileModifiedByOptions)
                            {
                                case SystemUserUpdateOptions.SystemUser:
                                    userName = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.Constant:
                                    userName = this._settingProfile.MetadataSettings.FileModifiedBy;
                                    userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    break;
                                case SystemUserUpdateOptions.PinnedConstant:
                                    // The expansion's out message replaces message, and the lookup
                                    // runs on the expanded name regardless.
                                    userName = ProcessRenameExpression(this._settingProfile.MetadataSettings.FileModifiedBy, mapping, path, out message);
                                    userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    break;
                                case SystemUserUpdateOptions.Mapped:
                                    // A null or empty mapping sets no message and leaves userId
                                    // unknown; a missing column sets a message and skips the
                                    // lookup.
                                    if (mapping != null && mapping.Count > 0)
                                    {
                                        if (mapping.ContainsKey(this._settingProfile.MetadataSettings.FileModifiedBy.ToLower()))
                                        {
                                            userName = mapping[this._settingProfile.MetadataSettings.FileModifiedBy.ToLower()].ToString();
                                            userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                        }
                                        else
                                        {
                                            message = ImportMessages.NoMappedColumnFileModifiedBy() + this._settingProfile.MetadataSettings.FileModifiedBy + ImportMessages.NoMappedColumnUseDefault();
                                        }
                                    }

                                    break;
                                case SystemUserUpdateOptions.SetFromDataset:
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        message = ReadCustomProperty(path, this._settingProfile.MetadataSettings.FileModifiedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileModifiedBy();
                                    }

                                    // The lookup needs a clean read and a non-empty name;
                                    // otherwise userId stays unknown.
                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    }

                                    break;
                                case SystemUserUpdateOptions.UpdateObject:
                                    if (Method != ImportMessages.DemoEdition())
                                    {
                                        // ReadDocumentProperty supplies the name here, with its
                                        // own demo message when Method equals the DemoEdition
                                        // text.
                                        message = ReadDocumentProperty(path, this._settingProfile.MetadataSettings.FileModifiedBy, ref userName);
                                    }
                                    else
                                    {
                                        message = ImportMessages.DemoFileModifiedByProperty();
                                    }

                                    if (string.IsNullOrEmpty(message) && !string.IsNullOrEmpty(userName))
                                    {
                                        userId = identity.GetWeb().GetUserId(userName, UserIDQueryType.LoginName, ref resolvedValue);
                                    }
                                    break;
                                case SystemUserUpdateOptions.Default:
                                    // Default takes the id straight from the content file's
                                    // GetModifiedBy with no web lookup, so resolvedValue stays
                                    // empty unless a fallback fills it.
                                    userId = file.GetModifiedBy();
                                    break;
                            }

                            // Same logging rule as the created-by builder, with the modified-by
                            // texts.
                            if (string.IsNullOrEmpty(message))
                            {
                                if (userId == ImportMessages.UnknownUser())
                                {
                                    message = ImportMessages.UserNotInSite() + userName + ImportMessages.ModifiedByNotInSiteEnd();
                                }
                                else if (userId == ImportMessages.UnknownGroup())
                                {
                                    message = ImportMessages.GroupNotInSite() + userName + ImportMessages.ModifiedByNotInSiteEnd();
                                }
                                if (!string.IsNullOrEmpty(message))
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileModifiedByError(), message);
                                }
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileModifiedByError(), message);
                            }

                            if (userId == ImportMessages.UnknownUser() || userId == ImportMessages.UnknownGroup())
                            {
                                // The modified-by alternate type chooses the fallback, as the
                                // created-by alternate type does for the created-by column.
                                if (this._settingProfile.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.Constant)
                                {
                                    // The Constant alternate marks the default applied without
                                    // changing userId, so the ResolveMappedUser fallback below
                                    // still runs.
                                    message = ImportMessages.SetDefaultData() + Path + ImportMessages.SetDefaultModifiedByEnd();
                                    isDefaultApplied = true;
                                }
                                else
                                {
                                    // AlternateFileModifiedBy is resolved through ResolveUserId
                                    // and the note is kept in defaultMessage; it counts as applied
                                    // only when the lookup resolves.
                                    userId = ResolveUserId(identity, this._settingProfile.MetadataSettings.AlternateFileModifiedBy, ref resolvedValue);
                                    defaultMessage = ImportMessages.SetDefaultData() + this._settingProfile.MetadataSettings.AlternateFileModifiedBy + ImportMessages.SetDefaultModifiedByEnd();
                                    if (userId != ImportMessages.UnknownUser() && userId != ImportMessages.UnknownGroup())
                                    {
                                        isDefaultApplied = true;
                                    }
                                }
                            }

                            if (userId == ImportMessages.UnknownUser() || userId == ImportMessages.UnknownGroup())
                            {
                                string mappedMessage = "";
                                // ResolveMappedUser receives the original userName and the
                                // modified-by caption; its out message replaces defaultMessage
                                // even when empty.
                                userId = ResolveMappedUser(identity, out mappedMessage, userName, ImportMessages.FileModifiedByCaption(), ref resolvedValue);
                                defaultMessage = mappedMessage;
                                if (userId != ImportMessages.UnknownUser() && userId != ImportMessages.UnknownGroup())
                                {
                                    isDefaultApplied = true;
                                }
                            }

                            // A fallback note replaces the earlier error text before routing.
                            if (!string.IsNullOrEmpty(defaultMessage))
                            {
                                message = defaultMessage;
                            }
                            if (!string.IsNullOrEmpty(message))
                            {
                                if (isDefaultApplied)
                                {
                                    propertyValue.MessageToTake = message;
                                }
                                else
                                {
                                    // Unapplied messages become errors prefixed with
                                    // ModifiedByNoDefault.
                                    propertyValue.ExceptionMessage = CombinePath(ImportMessages.ModifiedByNoDefault(), message);
                                }
                            }
                        }
                    }
                    else
                    {
                        propertyValue.ExceptionMessage = CombinePath(ImportMessages.ModifiedByNoDefault(), message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged only; the unknown marker or the id resolved so far is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.FileModifiedByError(), ex.Message);
            }

            // CurrentValue is the id text or a marker, and ResolvedValue what the last lookup
            // wrote.
            propertyValue.CurrentValue = userId;
            propertyValue.ResolvedValue = resolvedValue;
            return propertyValue;
        }

        /// <summary>
        /// Evaluate the checkIn comment properties to the SharePoint Files.
        /// </summary>
        ///
        /// <param name="metadata">a dictionary object holding the file metadata.</param>
        ///
        /// <param name="filePath">a string value, that indicates the path of the source file.</param>
        ///
        /// <returns>The property value.</returns>
        private DKPropertyValue BuildCheckInComment(Dictionary<string, object> metadata, string filePath)
        {
            string message = string.Empty;
            // checkinComments stays empty, and becomes CurrentValue, whenever no option supplies
            // text.
            string checkinComments = string.Empty;
            DKPropertyValue propertyValue = null;
            Dictionary<string, object> columnsMapping = null;
            string path = string.Empty;
            
            try
            {
                propertyValue = new DKPropertyValue();

                columnsMapping = metadata;
                path = filePath;
                // PreviousValue carries the check-in comment caption.
                propertyValue.PreviousValue = ImportMessages.CheckInCommentsCaption();

                // With no setting profile the comment is empty.
                if (this._settingProfile != null)
                {
                    switch (this._settingProfile.MetadataSettings.CheckInCommentOption)
                    {
                        case CheckInCommentOptions.DefaultValue:
                            // DefaultValue yields an empty comment.
                            checkinComments = string.Empty;
                            break;
                        case CheckInCommentOptions.Constant:
                            // Constant passes the CheckInComments setting through ExpandPathTokens
                            // with true before use.
                            checkinComments = this.ExpandPathTokens(this._settingProfile.MetadataSettings.CheckInComments, true);
                            break;
                        case CheckInCommentOptions.Mapped:
                            // Mapped takes the column named by the lower-cased CheckInComments
                            // setting; a null or empty mapping or a missing column leaves the
                            // comment empty with no message or log entry.
                            if (columnsMapping != null && columnsMapping.Count > 0)
                            {
                                if (columnsMapping.ContainsKey(this._settingProfile.MetadataSettings.CheckInComments.ToLower()))
                                {
                                    checkinComments = columnsMapping[this._settingProfile.MetadataSettings.CheckInComments.ToLower()].ToString();
                                }
                            }
                            break;
                        case CheckInCommentOptions.SetFromDataset:
                            // SetFromDataset expands the setting as an expression with the mapping
                            // and path through ProcessRenameExpression.
                            checkinComments = ProcessRenameExpression(this._settingProfile.MetadataSettings.CheckInComments, columnsMapping, path, out message);
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged only; the comment built so far is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.CheckInCommentsError(), ex.Message);
            }

            // Only CurrentValue is set: this builder reports no MessageToTake, ExceptionMessage or
            // ResolvedValue.
            propertyValue.CurrentValue = checkinComments;

            return propertyValue;
        }

        /// <summary>
        /// Evaluate the content type properties to the SharePoint Folders.
        /// </summary>
        ///
        /// <param name="columnsMapping">a dictionary object holding the folder metadata.</param>
        ///
        /// <param name="fileIdentity">the identity of the destination folder.</param>
        ///
        /// <param name="contentItem">the destination item.</param>
        ///
        /// <param name="cacheKey">the first cache key used to resolve the content type.</param>
        ///
        /// <param name="parentCacheKey">the second cache key used to resolve the content type.</param>
        ///
        /// <param name="filePath">a string value, that indicates the path of the source folder.</param>
        ///
        /// <returns>The property value.</returns>
        private DKPropertyValue BuildFolderContentType(Dictionary<string, object> columnsMapping, FileIdentity fileIdentity, ContentItem contentItem, CacheKey cacheKey, CacheKey parentCacheKey, string filePath)
        {
            string message = string.Empty;
            // isDefaultApplied routes the final message to MessageToTake when an alternate content
            // type or the default note was applied, otherwise to ExceptionMessage.
            bool isDefaultApplied = false;
            DKPropertyValue propertyValue = null;
            FileIdentity identity = null;
            ContentItem item = null;
            // contentType is filled through ref by ResolveFieldByName and becomes CurrentValue;
            // null means no content type was chosen.
            ContentTypeId contentType = null;
            Dictionary<string, object> mapping = null;
            CacheKey firstKey = null;
            CacheKey secondKey = null;
            string path = string.Empty;
            try
            {
                // Unlike the file builders, no PreviousValue caption is set here.
                propertyValue = new DKPropertyValue();
                mapping = columnsMapping;
                item = contentItem;
                firstKey = cacheKey;
                secondKey = parentCacheKey;
                path = filePath;
                identity = fileIdentity;

                if (this._settingProfile != null)
                {
                    switch (this._settingProfile.MetadataSettings.FolderContentTypeOption)
                    {
                        case ContentTypeOptions.ThisFolder:
                            // ThisFolder uses the destination's default content type only when the
                            // destination lists any and the default's Id starts with
                            // FolderContentTypePrefix; any other default is dropped to null.
                            if (identity.GetContentTypes() != null && identity.GetContentTypes().Count > 0)
                            {
                                contentType = identity.GetDefaultContentType();
                                if (contentType != null)
                                {
                                    if (contentType.Id.StartsWith(ImportMessages.FolderContentTypePrefix()))
                                    {
                                        // The content type is looked up again by its name through
                                        // ResolveFieldByName with both cache keys, which replaces
                                        // contentType through ref; the returned message is not
                                        // kept in this case.
                                        ResolveFieldByName(item, contentType.Name, firstKey, secondKey, ref contentType);
                                    }
                                    else
                                    {
                                        contentType = null;
                                    }
                                }
                            }
                            break;
                        case ContentTypeOptions.Constant:
                            // Constant resolves the FolderContentType setting by name.
                            message = ResolveFieldByName(item, this._settingProfile.MetadataSettings.FolderContentType, firstKey, secondKey, ref contentType);
                            break;
                        case ContentTypeOptions.Mapped:
                            // Mapped expands the setting with ProcessRenameExpression first; the
                            // expansion's out message is overwritten by the message
                            // ResolveFieldByName returns, so only resolution errors reach the
                            // fallback.
                            message = ResolveFieldByName(item, ProcessRenameExpression(this._settingProfile.MetadataSettings.FolderContentType, mapping, path, out message).ToString(), firstKey, secondKey, ref contentType);
                            break;
                        case ContentTypeOptions.SetFromDataset:
                            // SetFromDataset reads the column named by the lower-cased
                            // FolderContentType setting; a null or empty mapping sets no message
                            // and leaves contentType null for the default step at the end.
                            if (mapping != null && mapping.Count > 0)
                            {
                                if (mapping.ContainsKey(this._settingProfile.MetadataSettings.FolderContentType.ToLower()))
                                {
                                    message = ResolveFieldByName(item, mapping[this._settingProfile.MetadataSettings.FolderContentType.ToLower()].ToString(), firstKey, secondKey, ref contentType);
                                }
                                else
                                {
                                    message = ImportMessages.NoMappedColumn() + this._settingProfile.MetadataSettings.FolderContentType + ImportMessages.NoMappedColumnUseDefault();
                                }
                            }
                            break;
                        case ContentTypeOptions.PinnedConstant:
                            string contentTypeName = string.Empty;

                            // PinnedConstant reads the name from a custom property of the source
                            // at path; the demo text counts as an error.
                            if (Method != ImportMessages.DemoEdition())
                            {
                                message = ReadCustomProperty(path, this._settingProfile.MetadataSettings.FolderContentType, ref contentTypeName);
                            }
                            else
                            {
                                message = ImportMessages.DemoContentType();
                            }

                            // The name is resolved only after a clean read.
                            if (string.IsNullOrEmpty(message))
                            {
                                message = ResolveFieldByName(item, contentTypeName, firstKey, secondKey, ref contentType);
                            }
                            break;
                    }
                    // An error is logged, then AlternateFolderContentType is tried unless it
                    // equals the NoneOption text, ignoring case.
                    if (!string.IsNullOrEmpty(message))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.ContentTypeError(), message);
                        if (!string.Equals(this._settingProfile.MetadataSettings.AlternateFolderContentType, ImportMessages.NoneOption(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // A resolved alternate marks the default applied; a failing one leaves
                            // its own resolution message as an error.
                            message = ResolveFieldByName(item, this._settingProfile.MetadataSettings.AlternateFolderContentType, firstKey, secondKey, ref contentType);
                            if (string.IsNullOrEmpty(message))
                            {
                                isDefaultApplied = true;
                                message = ImportMessages.SetDefaultData() + this._settingProfile.MetadataSettings.AlternateFolderContentType + ImportMessages.SetDefaultContentTypeEnd();
                            }
                        }
                        else
                        {
                            // With no alternate the default-content-type note is applied, and
                            // contentType is not changed here.
                            isDefaultApplied = true;
                            message = ImportMessages.DefaultContentTypeWithoutParent();
                        }
                    }

                    if (!string.IsNullOrEmpty(message))
                    {
                        if (isDefaultApplied)
                        {
                            propertyValue.MessageToTake = message;
                        }
                        else
                        {
                            // Unapplied messages become errors prefixed with InvalidContentType.
                            propertyValue.ExceptionMessage = CombinePath(ImportMessages.InvalidContentType(), message);
                        }
                    }
                }
                else
                {
                    // Without a profile no option applies, and the default step below decides.
                    contentType = null;
                }

                // Default step, run whenever contentType is still null: the destination's default
                // content type is used if its Id starts with FolderContentTypePrefix, otherwise
                // the result stays null. The message from this resolution does not reach
                // propertyValue, whose messages were set above.
                if (contentType == null && identity.GetContentTypes() != null && identity.GetContentTypes().Count > 0)
                {
                    contentType = identity.GetDefaultContentType();
                    if (contentType != null)
                    {
                        if (contentType.Id.StartsWith(ImportMessages.FolderContentTypePrefix()))
                        {
                            message = ResolveFieldByName(item, contentType.Name, firstKey, secondKey, ref contentType);
                        }
                        else
                        {
                            contentType = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged only; the content type resolved so far is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.FileOperationCategory(), ImportMessages.ContentTypeError(), ex.Message);
            }

            // CurrentValue holds the ContentTypeId or null; no ResolvedValue is set for folders.
            propertyValue.CurrentValue = contentType;
            return propertyValue;
        }
    }
}
