using System;
using System.IO;
using System.Collections.Generic;
using System.Globalization;

using System.Data;
using Pelvera.Office.Controls;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.FileSystem;
using Pelvera.DMS;
using Pelvera.DMS.Controls;

using Pelvera.Dockit.Importing.Model;
using Pelvera.SharePoint;
using Pelvera.SharePoint.Configuration;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Lists;
using Pelvera.Dockit.SPWorker.Worker;



namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Provides the methods to initialize the taks settings and get the task statistics.
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Private Functions
        /// <summary>
        /// PrepareMetadataRule
        /// </summary>
        /// <param name="ofolder"></param>
        /// <param name="SourcefolderPath"></param>
        void PrepareMetadataRule(FileMapping ofolder, string SourcefolderPath)
        {
            // Both start values are replaced before they are read in every branch that uses them,
            // so the current time set here never reaches the query.
            DateTime lModifedTime = DateTime.Now;
            DateTime lCreatedTime = DateTime.Now;

            try
            {
                // Reset on every call, so the flag is true only when this call finds at least one
                // last-import placeholder; ValidateMetadataRule reads it to choose between
                // _queryString and the raw condition.
                _isQualifiedForLastImport = false;

                if (_folderMetadataRuleTable != null)
                {
                    // Removes any row left from a previous item so the folder rule table starts
                    // empty; ValidateMetadataRule clears it again before it adds its own row.
                    _folderMetadataRuleTable.Rows.Clear();
                }

                // _queryString starts as a copy of the folder condition, and each of the four
                // blocks below checks the text as already rewritten by the blocks before it, so
                // they run in this fixed order.
                _queryString = _folderImportConditionQuery.ToString();

                // Import Since Last Imported Condition
                if (_queryString.Contains(_txt_ImportSinceLastImported))
                {
                    // Set before the date work, so an exception further down still leaves the flag
                    // true with a partly rewritten query.
                    _isQualifiedForLastImport = true;

                    // A source time is used only for folders already imported; a folder not yet
                    // imported gets the earliest representable date instead.
                    if (ofolder.imported)
                    {
                        // Text without a time zone is read as UTC and the result is kept as UTC.
                        // When parsing fails, TryParse yields DateTime.MinValue, which is replaced
                        // by the current UTC time, and the folder's destination path is logged.
                        if (!DateTime.TryParse(ofolder.sourceTime.ToString(), CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out lModifedTime))
                        {
                            lModifedTime = DateTime.UtcNow;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageCategory, _MessageInvalidImportedDate, ofolder.destinationItemPath);
                        }

                        // Adding 1 sec to fix the issue of getting the same folder in import since last modified condition
                        lModifedTime = lModifedTime.AddSeconds(1);
                    }
                    else
                    {
                        // Not imported yet, so the condition compares against DateTime.MinValue,
                        // formatted below like any other date.
                        lModifedTime = DateTime.MinValue;
                    }

                    // Example: a source time that parses to 10:00:00 becomes 10:00:01 after the
                    // added second. It is formatted with _txt_DateTimeFormat, and every occurrence
                    // of the placeholder is replaced by _txt_ModifiedDate, that text and
                    // _txt_Quote.
                    _queryString = _queryString.Replace(_txt_ImportSinceLastImported, _txt_ModifiedDate + lModifedTime.ToString(_txt_DateTimeFormat) + _txt_Quote);
                }

                // Import Since Last Imported Modified Condition
                if (_queryString.Contains(_txt_ImportSinceLastImportedModified))
                {
                    _isQualifiedForLastImport = true;
                    DataRow lFoundRow = null;
                    string sLastModified;

                    // Only imported folders are looked up; others fall through to the
                    // DateTime.MinValue text.
                    if (ofolder.imported)
                    {
                        // Rows.Find with two values needs _tableImportedItems to have a two-column
                        // primary key in the order destination path, source folder path. Without
                        // that key it throws, and the outer catch logs the error and leaves
                        // _queryString partly rewritten.
                        lFoundRow = _tableImportedItems.Rows.Find(new object[] { ofolder.destinationItemPath, SourcefolderPath });

                        // Column 2 of the imported-items row holds the last recorded date; unlike
                        // the branch above, it goes into the query as text without the extra
                        // second or reformatting.
                        if (lFoundRow != null)
                            sLastModified = lFoundRow[2].ToString();
                        else
                            sLastModified = DateTime.MinValue.ToString();
                    }
                    else
                    {
                        // DateTime.MinValue.ToString() uses the current culture's default format,
                        // not _txt_DateTimeFormat as the modified and created time branches do.
                        sLastModified = DateTime.MinValue.ToString();
                    }

                    // The stored text is spliced in between _txt_ModifiedDate and _txt_Quote
                    // exactly as the row or culture formatted it.
                    _queryString = _queryString.Replace(_txt_ImportSinceLastImportedModified, _txt_ModifiedDate + sLastModified + _txt_Quote);
                }

                // Import Since Last Imported Created Condition
                if (_queryString.Contains(_txt_ImportSinceLastImportedCreated))
                {
                    // Set before parsing for the same reason as in the modified-time branch.
                    _isQualifiedForLastImport = true;

                    // Follows the modified-time steps, using sourceCreatedTime and
                    // _txt_CreatedDate.
                    if (ofolder.imported)
                    {
                        // Like the modified time above, the created time is parsed with the
                        // current culture its text is written in.
                        if (!DateTime.TryParse(ofolder.sourceCreatedTime.ToString(), CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out lCreatedTime))
                        {
                            // A failed parse falls back to the current UTC time and logs the
                            // destination path with the created-date message.
                            lCreatedTime = DateTime.UtcNow;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageCategory, _MessageInvalidImportedDateCreated, ofolder.destinationItemPath);
                        }

                        // Adding 1 sec to fix the issue of getting the same folder in import since last modified condition
                        lCreatedTime = lCreatedTime.AddSeconds(1);
                    }
                    else
                    {
                        // Not imported yet, so the earliest representable date is used.
                        lCreatedTime = DateTime.MinValue;
                    }
                    // Example: a created time of 08:15:30 goes into the condition as 08:15:31,
                    // formatted with _txt_DateTimeFormat between _txt_CreatedDate and _txt_Quote.
                    _queryString = _queryString.Replace(_txt_ImportSinceLastImportedCreated, _txt_CreatedDate + lCreatedTime.ToString(_txt_DateTimeFormat) + _txt_Quote);
                }

                // Import Since Last Imported Created Date Condition
                if (_queryString.Contains(_txt_ImportSinceLastImportedCreatedDate))
                {
                    // It reads column 2 of the imported-items row, the same column used for the
                    // last-modified branch.
                    _isQualifiedForLastImport = true;
                    DataRow lFoundRow = null;
                    string sLastCreated;

                    if (ofolder.imported)
                    {
                        // The same two-part key lookup as the last-modified branch, with the same
                        // primary key requirement.
                        lFoundRow = _tableImportedItems.Rows.Find(new object[] { ofolder.destinationItemPath, SourcefolderPath });

                        if (lFoundRow != null)
                            sLastCreated = lFoundRow[2].ToString();
                        else
                            sLastCreated = DateTime.MinValue.ToString();
                    }
                    else
                    {
                        // A folder not yet imported or a missing row both give DateTime.MinValue
                        // in the current culture's default format.
                        sLastCreated = DateTime.MinValue.ToString();
                    }
                    // The text is placed after _txt_CreatedDate, even though it comes from the
                    // same column 2 that the last-modified branch reads.
                    _queryString = _queryString.Replace(_txt_ImportSinceLastImportedCreatedDate, _txt_CreatedDate + sLastCreated + _txt_Quote);
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged; the flag and _queryString keep whatever the steps
                // before the failure set, and a later validation uses them as they are.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageCategory, ex.Message);
            }
        }

        /// <summary>
        /// CopyMetadataRowIntoMetadataRuleRow
        /// </summary>
        /// <param name="ometadataRow"></param>
        /// <param name="metadataRuleRow"></param>
        /// <param name="isFolderRule"></param>
        DataRow CopyMetadataRowIntoMetadataRuleRow(DataRow ometadataRow, DataRow metadataRuleRow, bool isFolderRule)
        {
            // Returns a new detached row of the folder or file rule table that holds the values of
            // ometadataRow. If the chosen table is null, the passed row comes back untouched. If a
            // step throws, the return value is whatever the variable held at that point, which can
            // be null right after the delete.
            try
            {
                if (isFolderRule)
                {
                    if (_folderMetadataRuleTable != null)
                    {
                        if (metadataRuleRow != null)
                        {
                            // The passed row is marked deleted and the variable is dropped, so
                            // callers must go on with the returned row rather than the one they
                            // passed in.
                            metadataRuleRow.Delete();
                            metadataRuleRow = null;
                        }

                        if (metadataRuleRow == null)
                        {
                            // NewRow gives a detached row with the folder table's columns and
                            // defaults. It is not added to the table here, so ValidateMetadataRule
                            // can add it later.
                            metadataRuleRow = _folderMetadataRuleTable.NewRow();
                        }

                        // With a null source row, the new row keeps only the table's default
                        // values.
                        if (ometadataRow != null)
                        {
                            // ItemArray copies values by column position, so the source row's
                            // columns must line up with the rule table's. A longer array, or a
                            // value the column type cannot take, throws and is logged by the
                            // catch.
                            metadataRuleRow.ItemArray = ometadataRow.ItemArray;
                        }
                    }
                }
                else
                {
                    // Same steps against the file rule table: delete the passed row, create a
                    // fresh one and copy the values by position.
                    if (_fileMetadataRuleTable != null)
                    {
                        if (metadataRuleRow != null)
                        {
                            metadataRuleRow.Delete();
                            metadataRuleRow = null;
                        }

                        if (metadataRuleRow == null)
                        {
                            metadataRuleRow = _fileMetadataRuleTable.NewRow();
                        }

                        if (ometadataRow != null)
                        {
                            metadataRuleRow.ItemArray = ometadataRow.ItemArray;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged with the copy-metadata message; the caller still gets a row, or null, as
                // described above.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageCopyMetadataRow, ex.Message);
            }
            return metadataRuleRow;
        }

        /// <summary>
        /// CopyDefaultValueIntoMetadataRuleRow
        /// </summary>
        /// <param name="otimeCreated"></param>
        /// <param name="otimeModified"></param>
        /// <param name="otimeAccessed"></param>
        /// <param name="ofileType"></param>
        /// <param name="ofileSize"></param>
        /// <param name="oitemName"></param>
        /// <param name="oisFolder"></param>
        /// <param name="ruleRow"></param>
        DataRow CopyDefaultValueIntoMetadataRuleRow(DateTime otimeCreated, DateTime otimeModified, DateTime otimeAccessed, string ofileType, double ofileSize, string oitemName, bool oisFolder, DataRow ruleRow)
        {
            // Writes the default time, size, type and name columns into ruleRow and returns the
            // same row object. A failing step stops the rest, and the columns written before it
            // stay set.
            try
            {
                // Short date strings follow the current culture, so their text depends on the
                // machine's settings, while the UTC columns hold DateTime values.
                ruleRow[_str_TimeCreated] = otimeCreated.ToShortDateString();
                // ToUniversalTime treats a DateTime of unspecified kind as local time and leaves
                // one already in UTC unchanged.
                ruleRow[_str_TimeCreatedUTC] = otimeCreated.ToUniversalTime();

                ruleRow[_str_TimeModified] = otimeModified.ToShortDateString();
                ruleRow[_str_TimeModifiedUTC] = otimeModified.ToUniversalTime();

                // The accessed time is written only as a short date; no UTC column is written for
                // it.
                ruleRow[_str_TimeAccessed] = otimeAccessed.ToShortDateString();

                // A folder gets only its item name; the size, type and file name columns keep
                // whatever the row already held.
                if (oisFolder)
                {
                    ruleRow[_str_ItemName] = oitemName;
                }
                else
                {
                    ruleRow[_str_FileSize] = ofileSize;

                    // DMS has written the extension property with a starting dot. This mismatch is because SP serevr is checking only for fileType length (if it's greater than 4). The starting dot is inserted from client-side gridview only
                    if (!string.IsNullOrEmpty(ofileType) && ofileType.Length >= 2)
                    {
                        // Drops the first character whatever it is, so '.docx' becomes 'docx'.
                        // Empty text, null or a single character is stored unchanged.
                        ruleRow[_str_FileType] = ofileType.Substring(1);
                    }
                    else
                    {
                        ruleRow[_str_FileType] = ofileType;
                    }

                    // Everything from the last dot on is removed: 'report.v2.pdf' gives
                    // 'report.v2', and a name without a dot is kept whole. A null item name throws
                    // at IndexOf, and the catch logs it.
                    string sName = oitemName;
                    if (sName.IndexOf(_txt_Dot) > -1)
                    {
                        sName = sName.Substring(0, sName.LastIndexOf(_txt_Dot));
                    }

                    ruleRow[_str_FileName] = sName;
                    // This column gets the full item name, extension included.
                    ruleRow[_str_FileNameExtension] = oitemName;
                }
            }
            catch (Exception ex)
            {
                // Logged with the default-value message; the partly filled row is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageCopyDefaultValue, ex.Message);
            }
            return ruleRow;
        }

        /// <summary>
        /// CopyFileSystemPropertiesIntoMetadataRuleRow
        /// </summary>
        /// <param name="FilePropertySource"></param>
        /// <param name="ruleRow"></param>
        DataRow CopyFileSystemPropertiesIntoMetadataRuleRow(string FilePropertySource, DataRow ruleRow)
        {
            // Reads eight file-system properties for the full source path through
            // RetriveFilePropertyFor and stores each value as text in its column. A throw from any
            // call stops the remaining ones, and the columns written before it keep their values.
            DataRow lruleRow = ruleRow;
            string lstrActions = string.Empty;

            // Properties are read for the full source path.
            string lFileOrFolderName = FilePropertySource;

            try
            {
                // A null row means no property is read and null is returned.
                if (lruleRow != null)
                {
                    string lstrAction = string.Empty;
                    string lstrPropertyValue = string.Empty;

                    // Each call hands back the value and an action text through out parameters;
                    // the value goes into the column right after.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_Attributes, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Attributes] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proGroup, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Group] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_ItemPathDisplay, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_ItemPath] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_NameWithoutExtension, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_NameWithoutExtension] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    // Owner, user and computer are read the same way and stored as plain text.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proOwner, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Owner] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_ParsingPath, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_ParsingPath] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_UserName, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_User] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_ComputerName, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Computer] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);
                }
            }
            catch (Exception ex)
            {
                // The log line carries lstrActions along with the error message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageSetFileSystemProperty, _MessageOriginalFileInfo, lstrActions, _MessageErrorOccurred, ex.Message);
            }

            // Returns the same row object that was passed in.
            return ruleRow;
        }


        /// <summary>
        /// CopyFileSystemAdvancedPropertiesIntoMetadataRuleRow
        /// </summary>
        /// <param name="FilePropertySource"></param>
        /// <param name="ruleRow"></param>
        DataRow CopyFileSystemAdvancedPropertiesIntoMetadataRuleRow(string FilePropertySource, DataRow ruleRow)
        {
            // Reads media and document properties for the full source path into ruleRow. Numeric
            // properties become integers and boolean ones become booleans, while the rest stay as
            // text. A null row is returned as null without reading anything.
            DataRow lruleRow = ruleRow;
            string lstrActions = string.Empty;
            string lstrPropertyValue = string.Empty;
            // As for the basic properties, the full source path is used here.
            string lFileOrFolderName = FilePropertySource;
            string lstrAction = string.Empty;

            if (lruleRow != null)
            {
                try
                {
                    // Media duration is stored as the raw property text.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaDuration, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_MediaDuration] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_MediaBitrate, out lstrPropertyValue, out lstrAction);
                    // int.TryParse leaves 0 when the text is not a plain integer: '128000' gives
                    // 128000, but '128 kbps' or empty text gives 0. bitRate is reused as the
                    // scratch integer for every numeric property below and reset to 0 before each
                    // one.
                    int bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaBitRate] = bitRate;
                    AppendActionString(lstrActions, lstrAction);
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_MediaChannels, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaChannels] = bitRate;
                    AppendActionString(lstrActions, lstrAction);
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_MediaAverageLevel, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaAvgLevel] = bitRate;
                    AppendActionString(lstrActions, lstrAction);

                    // The information entry is written only when lstrActions holds text.
                    if (!string.IsNullOrEmpty(lstrActions))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier_Information, _str_MessageCategory_Information, _str_MessageGetMediaAttributes, lstrActions);
                    }

                    bool lboolValue;

                    // The three date properties have their own try, so a bad date is logged and
                    // the remaining properties are still read.
                    try
                    {
                        lstrActions = string.Empty;

                        DateTime ldt = DateTime.MinValue;
                        RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaEncodedBy, out lstrPropertyValue, out lstrAction);
                        // DateTime.Parse throws on null, empty or unreadable text, which skips the
                        // two date properties after it. The parsed value goes into
                        // _str_TimeCreated, the column CopyDefaultValueIntoMetadataRuleRow also
                        // writes, so whichever of the two runs later sets it.
                        ldt = DateTime.Parse(lstrPropertyValue, CultureInfo.CurrentCulture);
                        lruleRow[_str_TimeCreated] = ldt.ToShortDateString();
                        AppendActionString(lstrActions, lstrAction);

                        ldt = DateTime.MinValue;
                        RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaEncodedSoftware, out lstrPropertyValue, out lstrAction);
                        // A failed TryParse leaves ldt at DateTime.MinValue, so the column gets
                        // that value's short date rather than staying empty.
                        DateTime.TryParse(lstrPropertyValue, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out ldt);
                        lruleRow[_str_MediaEncodedSoftware] = ldt.ToShortDateString();
                        AppendActionString(lstrActions, lstrAction);

                        ldt = DateTime.MinValue;
                        RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_MediaOwner, out lstrPropertyValue, out lstrAction);
                        DateTime.TryParse(lstrPropertyValue, CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out ldt);
                        // Same pattern, written to the column named by the literal "Media_Owner".
                        lruleRow["Media_Owner"] = ldt.ToShortDateString();
                        AppendActionString(lstrActions, lstrAction);
                    }
                    catch (Exception ex)
                    {
                        // Logged as information, so reading continues with the properties below.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier_Information, _str_MessageCategory_Information, _MessageGetMediaAttributes, _MessageGetMediaEncoded, lstrActions, ex.Message);
                    }

                    // The action text is cleared again before the remaining properties are read.
                    lstrActions = string.Empty;


                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_MediaLengthInSeconds, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaLengthInSeconds] = bitRate;
                    AppendActionString(lstrActions, lstrAction);


                    // The protected flag is stored as the raw text rather than parsed.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaProtected, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_MediaProtected] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaSampleRate, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaSampleRate] = bitRate;
                    AppendActionString(lstrActions, lstrAction);

                    // Goes through the integer parse like the other numeric properties, so
                    // non-numeric text becomes 0.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proMediaWriter, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_MediaWriter] = bitRate;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proSubject, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Subject] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proTitle, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Title] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_Width, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_Width] = bitRate;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_Copyright, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Copyright] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proComment, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Comment] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_CommentText, out lstrPropertyValue, out lstrAction);
                    // bool.TryParse accepts only "true" or "false", ignoring case and surrounding
                    // white space; any other text stores false.
                    bool.TryParse(lstrPropertyValue, out lboolValue);
                    lruleRow[_str_CommentText] = lboolValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proDescriptionAuthor, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_PropertyAuthor] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    // The date acquired is stored as raw text, unlike the media dates above, which
                    // are parsed and reformatted.
                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._dateAcquired, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_DateAcquired] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proKeywords, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Keywords] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proRating, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_Rating] = bitRate;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._proCompany, out lstrPropertyValue, out lstrAction);
                    lruleRow[_str_Company] = lstrPropertyValue;
                    AppendActionString(lstrActions, lstrAction);

                    RetriveFilePropertyFor(lFileOrFolderName, SystemProperty._str_Height, out lstrPropertyValue, out lstrAction);
                    bitRate = 0;
                    int.TryParse(lstrPropertyValue, out bitRate);
                    lruleRow[_str_Height] = bitRate;
                    AppendActionString(lstrActions, lstrAction);
                }
                catch (Exception ex)
                {
                    // A failure outside the inner try stops the remaining properties, and the
                    // values set before it stay in the row.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _str_MessageCategory_Information, _MessageGetAdvancedProperties, _MessageGetAdvancedAttributes, lstrActions, ex.Message);
                }

            }
            return lruleRow;
        }


        /// <summary>
        /// ValidateMetadataRule
        /// </summary>
        /// <param name="oMetadataRuleRow"></param>
        /// <param name="isFolderRule"></param>
        MetadataRuleValidationResult ValidateMetadataRule(DataRow oMetadataRuleRow, bool isFolderRule, out string validationError)
        {
            // The result starts as ErrorOccurred, so when the chosen rule table is null the method
            // returns ErrorOccurred with an empty validationError.
            MetadataRuleValidationResult lMetadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
            validationError = string.Empty;

            if (isFolderRule)
            {
                if (_folderMetadataRuleTable != null)
                {
                    try
                    {
                        // During evaluation the table holds at most this one row, which is why
                        // exactly one match means the row meets the condition.
                        _folderMetadataRuleTable.Rows.Clear();

                        if (oMetadataRuleRow != null)
                        {
                            // Rows.Add throws for a row that belongs to another table or is
                            // already in one, so the row must come from this table's NewRow, as
                            // CopyMetadataRowIntoMetadataRuleRow produces it. AcceptChanges then
                            // marks the row Unchanged.
                            _folderMetadataRuleTable.Rows.Add(oMetadataRuleRow);
                            _folderMetadataRuleTable.AcceptChanges();
                        }

                        // A condition equal to the empty string accepts the item without running
                        // any filter.
                        if (_folderImportConditionQuery != string.Empty)
                        {
                            DataRow[] foundRows;

                            // When PrepareMetadataRule replaced a last-import placeholder, the
                            // rewritten _queryString is filtered instead of the raw condition,
                            // which still holds the placeholders.
                            if (_isQualifiedForLastImport)
                            {
                                foundRows = _folderMetadataRuleTable.Select(_queryString);
                            }
                            else
                            {
                                foundRows = _folderMetadataRuleTable.Select(_folderImportConditionQuery);
                            }

                            // Select returns an empty array when nothing matches. With a null
                            // oMetadataRuleRow the table stays empty, so the result is
                            // NotSatisfied.
                            if (foundRows != null && foundRows.Length == 1)
                            {
                                lMetadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                            }
                            else
                            {
                                lMetadataRuleValidationResult = MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                        else
                        {
                            lMetadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                        }
                    }
                    catch (Exception ex)
                    {
                        // A malformed filter, or a comparison the column types cannot make, throws
                        // here. The caller gets ErrorOccurred, with the message after
                        // _txt_ErrorOccured, and the log also records the raw condition.
                        lMetadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
                        validationError = _txt_ErrorOccured + ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataValidation, ex.Message, _folderImportConditionQuery);
                    }
                }
            }
            else
            {
                if (_fileMetadataRuleTable != null)
                {
                    try
                    {
                        // The file branch repeats the folder steps against _fileMetadataRuleTable
                        // and _fileImportConditionQuery.
                        _fileMetadataRuleTable.Rows.Clear();

                        if (oMetadataRuleRow != null)
                        {
                            _fileMetadataRuleTable.Rows.Add(oMetadataRuleRow);
                            _fileMetadataRuleTable.AcceptChanges();
                        }

                        if (_fileImportConditionQuery != string.Empty)
                        {
                            DataRow[] foundRows;

                            // This branch also chooses _queryString whenever
                            // _isQualifiedForLastImport is set.
                            if (_isQualifiedForLastImport)
                            {
                                foundRows = _fileMetadataRuleTable.Select(_queryString);
                            }
                            else
                            {
                                foundRows = _fileMetadataRuleTable.Select(_fileImportConditionQuery);
                            }

                            if (foundRows != null && foundRows.Length == 1)
                            {
                                lMetadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                            }
                            else
                            {
                                lMetadataRuleValidationResult = MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                        else
                        {
                            lMetadataRuleValidationResult = MetadataRuleValidationResult.Satisfied;
                        }
                    }
                    catch (Exception ex)
                    {
                        lMetadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
                        validationError = _txt_ErrorOccured + ex.Message;
                        // The log records the raw file condition, even when _queryString was the
                        // text that was filtered.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataValidation, ex.Message, _fileImportConditionQuery);
                    }
                }
            }

            return lMetadataRuleValidationResult;
        }



        /// <summary>
        /// GetSiteRelativeURL
        /// </summary>
        /// <param name="list"></param>
        /// <param name="destinationPath"></param>
        /// <returns></returns>
        string GetSiteRelativeURL(Pelvera.SharePoint.Lists.List list, string destinationPath)
        {
            // Turns a full destination URL into a path relative to the list's site. On any
            // exception the empty string is returned.
            string destinationWithoutSiteRelativePath = string.Empty;

            try
            {
                // For a document library, as many characters as the web URL has are cut from the
                // start of destinationPath. Other lists instead have their root folder URL prefix
                // replaced by the server-relative root. Prefixes are removed by length alone, so a
                // 30-character web URL and a 50-character destination leave the last 20
                // characters.
                if (string.Equals(list.BaseType, _str_DocumentLibrary, StringComparison.InvariantCultureIgnoreCase))
                    destinationWithoutSiteRelativePath = destinationPath.Substring(list.Web.Url.Length);
                else
                    destinationWithoutSiteRelativePath = list.RootFolderServerRelativeUrl + destinationPath.Substring(list.RootFolder.Url.Length);

                // A single trailing _txt_Path is removed by cutting at its last occurrence, which
                // is the trailing one.
                if (destinationWithoutSiteRelativePath.EndsWith(_txt_Path))
                    destinationWithoutSiteRelativePath = destinationWithoutSiteRelativePath.Substring(0, destinationWithoutSiteRelativePath.LastIndexOf(_txt_Path));
            }
            catch (Exception ex)
            {
                // A destination shorter than the prefix makes Substring throw; the error is logged
                // and the empty string is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageSiteRelativeUrl, ex.Message);
            }

            return destinationWithoutSiteRelativePath;
        }


        /// <summary>
        /// GetUploadFileName
        /// </summary>
        /// <param name="filePath"></param>
        /// <param name="fileName"></param>
        /// <returns></returns>
        string GetUploadFileName(string filePath, string fileName, string fileNewName, string fileLinkName, Dictionary<string, object> metadata, ref bool isRenamingRuleAllowToImport, ref string renameFileValidationError)
        {
            // Builds the upload name in stages: pick a base name from the naming option, let
            // replication tasks override it, cut the extension, apply the character mapping rows
            // in order, truncate, and then add back the extension of the original fileName.
            // isRenamingRuleAllowToImport and renameFileValidationError report what the mapping
            // rows decided.
            string lHyperLinkFileName = string.Empty;
            string lSPFileNewName = string.Empty;
            string lextension = string.Empty;
            string lFileSystemFileName = string.Empty;
            string lstrActions = string.Empty;
            string lstringResult = string.Empty;
            string lNewFileName = string.Empty;
            Dictionary<string, object> lMetadata = null;

            try
            {
                lFileSystemFileName = filePath;
                // lstringResult starts as the original name, so any option below that leaves it
                // alone keeps fileName.
                lstringResult = fileName;

                lSPFileNewName = fileNewName;
                lHyperLinkFileName = fileLinkName;

                lMetadata = metadata;

                // Set true up front. Only a mapping row that reports ErrorOccurred sets it false,
                // and a later Satisfied row sets it back to true.
                isRenamingRuleAllowToImport = true;

                // Getting the extension to retain after evaluating the patter
                if (lstringResult.IndexOf(_txt_Dot) >= 0)
                {
                    // The extension is taken from the original fileName, from its last dot onward:
                    // 'report.final.docx' gives '.docx', and a name without a dot gives empty
                    // text.
                    lextension = lstringResult.Substring(lstringResult.LastIndexOf(_txt_Dot));
                }

                // With no mapping settings the name stays fileName and goes straight to the
                // mapping and truncation steps.
                if (_mappingSettings != null)
                {
                    switch (_mappingSettings.MetadataSettings.FileNameOption)
                    {
                        #region Static Text

                        case NameOptions.Specified:
                            // Example: FileName 'Invoice' and extension '.pdf' give 'Invoice.pdf';
                            // the extension is cut below and added back at the end.
                            lstringResult = _mappingSettings.MetadataSettings.FileName + lextension.TrimEnd();

                            // Fallback order is FileName, then AlternateFileName plus the
                            // extension, then the original fileName with a log entry.
                            if (string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileName))
                            {
                                if (string.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFileName))
                                {
                                    lstringResult = fileName;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataFileName, _MessageEmptyString, _MessageUsingActualFileName, fileName);
                                }
                                else
                                {
                                    lstringResult = _mappingSettings.MetadataSettings.AlternateFileName + lextension.TrimEnd();
                                }
                            }
                            break;

                        #endregion

                        #region System Properties

                        case NameOptions.FromCustomProperty:
                        case NameOptions.FromSummaryProperty:
                            // The property named by FileName is read from the file. No extension
                            // is added here, and the cut below stops the value at its last dot, so
                            // 'v1.2 Draft' becomes 'v1' before '.docx' is added back.
                            if (!string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileName))
                            {
                                lstringResult = FetchFileProperties(_mappingSettings.MetadataSettings.FileName, lFileSystemFileName, out lstrActions);
                            }
                            else
                            {
                                lstringResult = fileName;
                            }

                            // An empty property value falls back to the original name.
                            if (string.IsNullOrEmpty(lstringResult))
                            {
                                lstringResult = fileName;
                            }
                            break;

                        #endregion

                        #region Metadata (Column Name)

                        case NameOptions.FromMetadata:
                            // The key is FileName in lower case, and a blank value keeps the
                            // original name. When metadata is present, a null FileName throws at
                            // ToLower, and the outer catch returns fileName trimmed with its
                            // extension intact.
                            if (lMetadata != null && lMetadata.Count > 0 && lMetadata.ContainsKey(_mappingSettings.MetadataSettings.FileName.ToLower()) && !string.IsNullOrEmpty(lMetadata[_mappingSettings.MetadataSettings.FileName.ToLower()].ToString().Trim()))
                            {
                                lstringResult = lMetadata[_mappingSettings.MetadataSettings.FileName.ToLower()].ToString() + lextension.TrimEnd();
                            }
                            break;

                        #endregion

                        #region Metadata Template

                        case NameOptions.Usefunction:
                            // Evaluate fills the template held in FileName from the metadata and
                            // the file path.
                            lstringResult = Evaluate(_mappingSettings.MetadataSettings.FileName, lMetadata, filePath, out lstrActions);

                            // An empty template result falls back to the original name and is
                            // logged with the file path.
                            if (string.IsNullOrEmpty(lstringResult))
                            {
                                lstringResult = fileName;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataFileName, _MessageEmptyTemplate + filePath + _MessageTemplateFallback);
                            }
                            break;

                        #endregion

                        #region Same Folder Structure

                        case NameOptions.UseDefault:
                            // UseDefault follows the same steps and fallbacks as Specified;
                            // options not listed in this switch keep fileName.
                            lstringResult = _mappingSettings.MetadataSettings.FileName + lextension.TrimEnd();

                            if (string.IsNullOrEmpty(_mappingSettings.MetadataSettings.FileName))
                            {
                                if (string.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFileName))
                                {
                                    lstringResult = fileName;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataFileName, _MessageEmptyString, _MessageUsingActualFileName, fileName);
                                }
                                else
                                {
                                    lstringResult = _mappingSettings.MetadataSettings.AlternateFileName + lextension.TrimEnd();
                                }
                            }
                            break;

                            #endregion
                    }
                }

                // Rename for Task Type - Replicate
                if (_taskType == TaskActionType.ReplicateWebToWeb || _taskType == TaskActionType.ReplicateWebToList || _taskType == TaskActionType.ViewContentInPlace || _taskType == TaskActionType.DeleteWebContent)
                {
                    // When no new name is given but a link name is, the link name is used and the
                    // extension becomes ".url".
                    if (string.IsNullOrEmpty(lSPFileNewName) && !string.IsNullOrEmpty(lHyperLinkFileName))
                    {
                        lSPFileNewName = lHyperLinkFileName;
                        lextension = ".url";
                    }

                    if (!string.IsNullOrEmpty(lSPFileNewName))
                    {
                        // A non-empty new name replaces whatever the naming option produced. Its
                        // own extension is cut below, and lextension is appended instead.
                        lstringResult = lSPFileNewName;
                    }
                }

                // Remove Extension or Get only the file name
                if (lstringResult.IndexOf(_txt_Dot) >= 0)
                {
                    // Cuts at the last dot, so 'a.b.c' becomes 'a.b' and a name without a dot is
                    // kept; the mapping rows then see only the base name.
                    lstringResult = lstringResult.Substring(0, lstringResult.LastIndexOf(_txt_Dot));
                }

                if (_fileMappingValues != null && _fileMappingValues.Length > 0)
                {
                    foreach (DataRow row in _fileMappingValues)
                    {
                        // character search should not happen for Value, when the character mapping option is set to Metadata Template
                        try
                        {
                            // In metadata template mode on servers with major version 16 or
                            // higher, rows whose source value equals _txt_LessThan,
                            // _txt_GreaterThan, _txt_And or _txt_Percentage are skipped.
                            if (string.Equals(_taskSettings.FileOptions.CharacterMapping, _str_MetadataTemplate, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (_web.Context.GetServerMajorVersion() >= 16)
                                {
                                    if (string.Equals(row[0].ToString(), _txt_LessThan, StringComparison.InvariantCultureIgnoreCase) || string.Equals(row[0].ToString(), _txt_GreaterThan, StringComparison.InvariantCultureIgnoreCase) ||
                                   string.Equals(row[0].ToString(), _txt_And, StringComparison.InvariantCultureIgnoreCase) || string.Equals(row[0].ToString(), _txt_Percentage, StringComparison.InvariantCultureIgnoreCase))
                                    { continue; }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // If the version check throws, a warning is logged and the row is
                            // still applied.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier_Warning, _MessageMetadataFileName, _MessageSharePointVersionError, ex.Message);
                        }

                        // Each row maps row[0] to row[1] on the output of the row before, so row
                        // order matters. renameFileValidationError is overwritten by every call
                        // and keeps the last row's message.
                        RenamingRuleValidationResult lResult = RenameFileOrFolderNames(lstringResult, row[0].ToString(), row[1].ToString(), out lNewFileName, out renameFileValidationError);

                        if (lResult == RenamingRuleValidationResult.Satisfied)
                        {
                            lstringResult = lNewFileName;
                            isRenamingRuleAllowToImport = true;
                            // This flag is set once any row applies and is not reset in this
                            // method.
                            _fileRenamingRuleApplied = true;
                        }
                        else if (lResult == RenamingRuleValidationResult.ErrorOccurred)
                        {
                            isRenamingRuleAllowToImport = false;
                        }
                    }
                }

                // Renamed the file name with the truncate string
                if (_isFileNameTruncationRequired)
                {
                    // The limit leaves room for the extension: a maximum of 128 with '.docx' lets
                    // the base name keep at most 123 characters.
                    lstringResult = GetTruncatedName(lstringResult, (_maxAllowedFileNameLength - lextension.Length), true);
                }

                // The base name is trimmed before the extension goes back on, so 'Invoice ' plus
                // '.pdf' gives 'Invoice.pdf'.
                lstringResult = lstringResult.Trim() + lextension;
            }
            catch (Exception ex)
            {
                // After a failure the method returns whatever lstringResult held, so a failure
                // after the extension was cut returns a name without an extension.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(_EventIdentifier, _MessageMetadataFileName, ex.Message);
            }

            // Runs outside the try, so if lstringResult is still null, as it is when fileName is
            // null, the call throws here.
            return lstringResult.Trim();
        }

        #endregion
    }
}
