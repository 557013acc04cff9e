/*
 * Works out the created, modified and discussion last-updated dates to apply during an export, and
 * records any problems found. Each date comes from one of four configured sources: none, a mapped
 * SharePoint column on the source folder, a fixed value in the settings, or a column of the
 * current external metadata row. Results go into instance fields such as _folderTimeCreated and
 * _discussionLastUpdatedTime. Problems go either into per-date flags and descriptions or into the
 * shared _metadataErrorDescription and _isMetadataError. Each date first needs an empty status
 * from CheckServiceStatusForSystemDate. A failed date can be replaced by a configured alternate
 * value when a column mapping template is set.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Security;
using Microsoft.SharePoint.Client;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Composite;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.Properties;
using br = Pelvera.XPlica.Exporting.XPlicaListManagement15.br;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {

        #region Methods for System Dates

        /// <summary>
        /// Fills the folder created-date fields and then the modified-date fields, in that order,
        /// each in its own block with the same layout. A failure in the created half does not stop
        /// the modified half. Each half ends by setting its own error flag and description only
        /// when it produced a message, so a date that resolves without a message leaves those
        /// fields as they were.
        /// </summary>
        private void SetSystemDates(SPFolder targetFolder, SPFolder sourceFolder)
        {
            string serviceStatus = "";
            // Starts false, so any message that no alternate value resolves is reported as an
            // error rather than as a note.
            bool isValidFormat = false;
            
            //set created time
            serviceStatus = CheckServiceStatusForSystemDate(false, true);
            // An empty status lets the created date be resolved; any other text skips the date and
            // is reported as a created-date error in the else branch.
            if (serviceStatus == "")
            {
                // With the import flag off, none of the created-date fields or flags are touched.
                if (_columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                {
                    string folderTimeCreated = "";
                    string folderTimeCreatedErrorDescription = "";

                    // Every case except NotApplicable can leave a text message in
                    // folderTimeCreatedErrorDescription, and the fallback below reads it.
                    switch (_columnMappingSettings.MetadataSettings.FolderCreatedDateOptions)
                    {
                        // MinValue is used throughout as the "no date" value, and this case adds
                        // no message.
                        case SystemDateUpdateOptions.NotApplicable:
                            _folderTimeCreated = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            ClosedForm mappedField = null;

                            // A missing entry in MappedSystemFields is not an error; the else
                            // branch reads the folder's own system created date instead.
                            if (_listCache.MappedSystemFields.TryGetValue(br.aer(), out mappedField))
                            {
                                // If the mapped field is null, or the source item has no value
                                // under its internal RPC name, nothing is assigned and no message
                                // is produced.
                                if ((mappedField != null)
                                    && null != sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)])
                                {
                                    try
                                    {
                                        // TryParse does not throw on bad text; it returns false
                                        // and sets the UTC field to DateTime.MinValue. The local
                                        // _folderTimeCreated is not written here.
                                        DateTime.TryParse(sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)].ToString(), out _folderTimeCreatedUtc);
                                    }
                                    catch (Exception ex)
                                    {
                                        folderTimeCreatedErrorDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.FolderCreatedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(folderTimeCreated);
                                        _folderTimeCreated = DateTime.MinValue;

                                        isValidFormat = false;
                                    }
                                }
                            }
                            else
                            {
                                // Reads the created date straight from the source folder when no
                                // mapping exists for this key.
                                _folderTimeCreated = sourceFolder.RetrieveSystemCreatedDate();
                                // Builds a DateTime with the same ticks but marked as UTC. The
                                // clock value is not shifted; for example, 10:00 read from the
                                // folder stays 10:00, now with Kind set to Utc.
                                _folderTimeCreatedUtc = new DateTime(_folderTimeCreated.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.Specified:
                            // Resets before parsing so that a parse failure cannot leave a value
                            // from an earlier folder in place.
                            _folderTimeCreated = DateTime.MinValue;
                            folderTimeCreated = _columnMappingSettings.MetadataSettings.FolderCreatedDate;

                            try
                            {
                                // The fixed text from the settings is parsed with the current
                                // culture, so the same setting can parse differently, or fail, on
                                // machines with different regional settings.
                                _folderTimeCreated = DateTime.Parse(folderTimeCreated ,CultureInfo.CurrentCulture);
                                // Converts to UTC only when the target list's base type is greater
                                // than 1 and its time-zone mode is not 1. For example, base type 2
                                // with mode 0 converts, while base type 2 with mode 1 or base type
                                // 1 with any mode keeps the parsed value. ToUniversalTime treats a
                                // parsed value with no offset as local time.
                                if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                {
                                    _folderTimeCreated = _folderTimeCreated.ToUniversalTime();
                                }
                            }
                            catch(Exception ex)
                            {
                                // The message joins the setting, the exception text and the quoted
                                // value that failed to parse, so it can be traced back to the
                                // input.
                                folderTimeCreatedErrorDescription = br.abr()
                                + _columnMappingSettings.MetadataSettings.FolderCreatedDate + br.bnb()
                                + ex.Message + br.acz()
                                + StringFormat.Quotes(folderTimeCreated);
                                _folderTimeCreated = DateTime.MinValue;
                                isValidFormat = false;
                            }
                            break;
                        case SystemDateUpdateOptions.ExternalColumn:
                            _folderTimeCreated = DateTime.MinValue;
                            // The external source needs a current metadata row; without one the
                            // else branch records a message and the date stays MinValue.
                            if (_metadataRow != null)
                            {
                                // The setting names a column of _metadataTable. If that column is
                                // absent, a message naming it is recorded instead of throwing on
                                // the row lookup.
                                if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FolderCreatedDate))
                                {
                                    folderTimeCreated = _metadataRow[_columnMappingSettings.MetadataSettings.FolderCreatedDate].ToString();
                                    // Builds the exact-parse pattern from the task's date format,
                                    // the joining text and the time format. Only when all of it
                                    // trims to nothing does the code fall back to a culture-based
                                    // parse.
                                    string strDateTime = _taskSettings.Lookup.DateFormat + br.acz() + _taskSettings.Lookup.TimeFormat;
                                    try
                                    {
                                        // A blank pattern means a lenient parse with the current
                                        // culture. A non-blank pattern needs an exact match under
                                        // the invariant culture, so a value that carries seconds
                                        // fails against a pattern without them and ends in the
                                        // catch.
                                        if (strDateTime.Trim() == "")
                                        {
                                            _folderTimeCreated = DateTime.Parse(folderTimeCreated, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            _folderTimeCreated = DateTime.ParseExact(folderTimeCreated, strDateTime.Trim(), CultureInfo.InvariantCulture);
                                        }
                                        // Same UTC conversion rule as the fixed-value case; see
                                        // the note there.
                                        if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                        {
                                            _folderTimeCreated = _folderTimeCreated.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        folderTimeCreatedErrorDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.FolderCreatedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(folderTimeCreated);
                                        _folderTimeCreated = DateTime.MinValue;
                                    }
                                }
                                else
                                {
                                    // Missing column: the message names the configured column, and
                                    // the date stays MinValue from the reset above.
                                    folderTimeCreatedErrorDescription = br.blc()
                                    + _columnMappingSettings.MetadataSettings.FolderCreatedDate + br.bnr();
                                }
                            }
                            else
                            {
                                // No metadata row at all: a fixed message with no column name.
                                folderTimeCreatedErrorDescription = br.bnc();
                            }
                            break;
                    }
                    // The alternate value is tried only when a message exists and the task has a
                    // non-empty column mapping template. Without a template, isValidFormat stays
                    // false and the message becomes a created-date error below.
                    if ((folderTimeCreatedErrorDescription != string.Empty) && (_columnMappingSettings != null) && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        // When the alternate setting matches br.blf() (ignoring case), no
                        // alternate is parsed. That branch marks the result valid and records a
                        // message with the current local time, without assigning
                        // _folderTimeCreated.
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate, br.blf(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // The alternate is parsed with the current culture and goes
                                // through the same UTC conversion rule as the primary value.
                                _folderTimeCreated=DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate,CultureInfo.CurrentCulture);
                                if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                {
                                    _folderTimeCreated = _folderTimeCreated.ToUniversalTime();
                                }
                                // A successful alternate turns the earlier failure into a note:
                                // the flag is cleared below and the description is replaced by one
                                // naming the alternate value.
                                isValidFormat = true;
                                folderTimeCreatedErrorDescription = br.bnw()
                                    + _columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate + br.bnd();
                            }
                            catch(Exception ex)
                            {
                                // If the alternate also fails, the message is replaced by one
                                // carrying the alternate parse error. _folderTimeCreated keeps
                                // whatever the primary case left, usually MinValue.
                                isValidFormat = false;
                                folderTimeCreatedErrorDescription = br.cnr() + ex.Message + br.abr()
                                    + _columnMappingSettings.MetadataSettings.AlternateFolderCreatedDate + br.bne();
                            }
                        }
                        else
                        {
                            // Counts as valid, so the outcome below is stored as a note and not as
                            // an error.
                            isValidFormat = true;
                            folderTimeCreatedErrorDescription = br.blg() + DateTime.Now.ToString() + br.bnd();
                        }

                    }
                    // With no message, the created-date flag and description are left untouched by
                    // this call.
                    if (folderTimeCreatedErrorDescription != string.Empty)
                    {
                        if (isValidFormat)
                        {
                            // Resolved through the fallback: the flag is cleared, but the
                            // explanatory text is still kept in the description.
                            _isCreatedDateError = false;
                            _createdDateErrorDescription = folderTimeCreatedErrorDescription;
                        }
                        else
                        {
                            _isCreatedDateError = true;
                            // An unresolved failure sets the flag and passes the message through
                            // AppendActionString together with br.bnx().
                            _createdDateErrorDescription = AppendActionString(br.bnx(), folderTimeCreatedErrorDescription);
                        }
                    }
                }
            }
            else
            {
                // A non-empty service status counts as a created-date error, whether or not the
                // created-date import is enabled.
                _isCreatedDateError = true;
                _createdDateErrorDescription = AppendActionString(br.bnf(), serviceStatus);
            }


            //Set Modified time
            serviceStatus = CheckServiceStatusForSystemDate(false, false);
            // The modified half repeats the created-date flow; it differs only in the fields it
            // writes, its lookup key and some message pieces.
            if (serviceStatus == "")
            {
                // With the import flag off, none of the modified-date fields or flags are touched.
                if (_columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                {
                    string folderModifiedTime = "";
                    string folderModifiedTimeErrorDescription = "";

                    switch (_columnMappingSettings.MetadataSettings.FolderModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.NotApplicable:
                            // MinValue stands for no modified date, and no message is added.
                            _folderTimeLastModified = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                             ClosedForm mappedField = null;

                             // Looks up a different mapped-field key from the created half; as
                             // there, a missing entry falls back to the folder's own system
                             // modified date.
                             if (_listCache.MappedSystemFields.TryGetValue(br.aes(), out mappedField))
                            {
                                // If the mapped field is null or the item value is null, nothing
                                // is assigned and no message is produced.
                                if ((mappedField != null) && null != sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)])
                                {
                                    try
                                    {
                                        // On unparseable text TryParse sets the UTC field to
                                        // MinValue instead of throwing; _folderTimeLastModified is
                                        // not written here.
                                        DateTime.TryParse(sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)].ToString(), out _folderTimeLastModifiedUtc);
                                    }
                                    catch (Exception ex)
                                    {
                                        folderModifiedTimeErrorDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.FolderModifiedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(folderModifiedTime);
                                        _folderTimeLastModified = DateTime.MinValue;
                                        isValidFormat = false;
                                    }
                                }
                            }
                            else
                            {
                                _folderTimeLastModified = sourceFolder.RetrieveSystemLastModifiedDate();
                                // Same ticks, relabelled as UTC; the clock value is not shifted.
                                _folderTimeLastModifiedUtc = new DateTime(_folderTimeLastModified.Ticks, DateTimeKind.Utc);
                            }
                            break;
                        case SystemDateUpdateOptions.Specified:
                            // Reset first so that a failed parse leaves MinValue and not an
                            // earlier folder's value.
                            _folderTimeLastModified = DateTime.MinValue;
                            folderModifiedTime = _columnMappingSettings.MetadataSettings.FolderModifiedDate;

                            try
                            {
                                // The fixed modified text is parsed with the current culture, as
                                // the created date is.
                                _folderTimeLastModified = DateTime.Parse(folderModifiedTime, CultureInfo.CurrentCulture);
                                // Converts to UTC only when the base type is greater than 1 and
                                // the time-zone mode is not 1, as in the created half.
                                if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                {
                                    _folderTimeLastModified = _folderTimeLastModified.ToUniversalTime();
                                }
                            }
                            catch (Exception ex)
                            {
                                folderModifiedTimeErrorDescription = br.abr()
                                    + _columnMappingSettings.MetadataSettings.FolderModifiedDate + br.bnb()
                                    + ex.Message + br.acz()
                                    + StringFormat.Quotes(folderModifiedTime);
                                _folderTimeLastModified = DateTime.MinValue;
                                isValidFormat = false;
                            }
                            break;
                        case SystemDateUpdateOptions.ExternalColumn:
                            // Defaults to MinValue so that every failure path below leaves "no
                            // date".
                            _folderTimeLastModified = DateTime.MinValue;
                            if (_metadataRow != null)
                            {
                                // A missing column produces a message with different trailing text
                                // from the created half, from br.bny().
                                if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FolderModifiedDate))
                                {
                                    folderModifiedTime = _metadataRow[_columnMappingSettings.MetadataSettings.FolderModifiedDate].ToString();
                                    // Same pattern rule as the created date: a blank trimmed
                                    // pattern means a culture parse, anything else means an exact
                                    // invariant-culture match.
                                    string strDateTime = _taskSettings.Lookup.DateFormat + br.acz() + _taskSettings.Lookup.TimeFormat;
                                    try
                                    {
                                        if (strDateTime.Trim() == "")
                                        {
                                            _folderTimeLastModified = DateTime.Parse(folderModifiedTime, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            _folderTimeLastModified = DateTime.ParseExact(folderModifiedTime, strDateTime.Trim(), CultureInfo.InvariantCulture);
                                        }

                                        // Same UTC conversion condition as every other parsed
                                        // folder date in this method.
                                        if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                        {
                                            _folderTimeLastModified = _folderTimeLastModified.ToUniversalTime();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        folderModifiedTimeErrorDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.FolderModifiedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(folderModifiedTime);
                                        _folderTimeLastModified = DateTime.MinValue;
                                        isValidFormat = false;
                                    }
                                }
                                else
                                {
                                    folderModifiedTimeErrorDescription = br.blc()
                                    + _columnMappingSettings.MetadataSettings.FolderModifiedDate + br.bny();
                                }
                            }
                            else
                            {
                                // No metadata row: the same fixed message as the created half.
                                folderModifiedTimeErrorDescription = br.bnc();
                            }
                            break;
                    }
                    // The alternate modified date is tried only when there is a message and a
                    // column mapping template is set.
                    if ((folderModifiedTimeErrorDescription != string.Empty) && (_columnMappingSettings != null) && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        // The br.blf() comparison ignores case, as in the created half.
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate, br.blf(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                _folderTimeLastModified=DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate,CultureInfo.CurrentCulture);
                                if (targetFolder.RetrieveListDetails().RetrieveBaseType() > 1 && targetFolder.RetrieveListDetails().RetrieveTimezoneMode() != 1)
                                {
                                    _folderTimeLastModified = _folderTimeLastModified.ToUniversalTime();
                                }
                                // On success the description is replaced with a note naming the
                                // alternate value.
                                isValidFormat = true;
                                folderModifiedTimeErrorDescription = br.blg() + _columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate + br.bnl();
                            }
                            catch(Exception ex)
                            {
                                isValidFormat = false;
                                // On failure the message carries the exception text and the
                                // alternate value. isValidFormat stays false, so the result is
                                // reported as an error.
                                folderModifiedTimeErrorDescription = br.cnr() + ex.Message + br.abr() + _columnMappingSettings.MetadataSettings.AlternateFolderModifiedDate + br.bne();
                            }
                        }
                        else
                        {
                            // Records a note with the current local time and leaves
                            // _folderTimeLastModified as the primary case set it.
                            folderModifiedTimeErrorDescription = br.blg() + DateTime.Now.ToString() + br.bnl();
                            isValidFormat = true;
                        }
                    }
                    // No message means the modified-date flag and description keep their earlier
                    // values.
                    if (folderModifiedTimeErrorDescription != string.Empty)
                    {
                        if (isValidFormat)
                        {
                            // Resolved by the fallback: no error, but the explanatory text is
                            // kept.
                            _isModifiedDateError = false;
                            _modifiedDateErrorDescription = folderModifiedTimeErrorDescription;
                        }
                        else
                        {
                            _isModifiedDateError = true;
                            // An unresolved failure sets the flag and goes through
                            // AppendActionString with br.bnn().
                            _modifiedDateErrorDescription = AppendActionString(br.bnn(), folderModifiedTimeErrorDescription);
                        }
                    }
                }
            }
            else
            {
                // A service status failure is reported with the same br.bnn() prefix as an
                // unresolved modified-date failure.
                _isModifiedDateError = true;
                _modifiedDateErrorDescription = AppendActionString(br.bnn(), serviceStatus);
            }
        }

        /// <summary>
        /// Resolves the discussion last-updated date for a source folder using the same four
        /// sources as the folder dates, but it never converts to UTC. Unlike SetSystemDates, its
        /// messages are appended to the shared _metadataErrorDescription. _isMetadataError is only
        /// ever ORed, so once another step has set it, it stays set.
        /// </summary>
        private void SetSystemLastUpdatedDate(SPFolder sourceFolder)
        {
            string serviceStatus = "";
            // Uses the same status arguments as the created-date check in SetSystemDates.
            serviceStatus = CheckServiceStatusForSystemDate(false, true);
            bool isValidFormat = false;
            // An empty status lets the date be resolved; otherwise the status text is appended as
            // a metadata error in the else branch.
            if (serviceStatus == "")
            {
                if (_columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    string strMsgDescription = "";
                    string discussionBoardLastUpdatedDate = "";

                    switch (_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.NotApplicable:
                            // MinValue means no last-updated date, and no message is added.
                            _discussionLastUpdatedTime = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                             ClosedForm mappedField = null;

                             // A missing mapping is not an error; the else branch reads the
                             // folder's own last-updated date instead.
                             if (_listCache.MappedSystemFields.TryGetValue(br.bnp(), out mappedField))
                            {
                                if ((mappedField != null)
                                    && null != sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)])
                                {
                                    try
                                    {
                                        // TryParse leaves _discussionLastUpdatedUtc at MinValue
                                        // for unparseable text; _discussionLastUpdatedTime is not
                                        // written on this path.
                                        DateTime.TryParse(sourceFolder.ItemParams[RpcText.GetRpcInternalName(mappedField.RpcName)].ToString(), out _discussionLastUpdatedUtc);
                                    }
                                    catch(Exception ex)
                                    {
                                        // This message names the mapped field's MetadataName,
                                        // unlike the other cases, which name the configured
                                        // setting.
                                        strMsgDescription =br.abr() + mappedField.MetadataName + br.bnq() + ex.Message + br.aiy();
                                        isValidFormat = false;
                                        _discussionLastUpdatedTime = DateTime.MinValue;
                                    }
                                }
                            }
                            else
                            {
                                // Reads the folder's last-updated date directly when there is no
                                // mapping.
                                _discussionLastUpdatedTime = sourceFolder.RetrieveSystemLastUpdatedDate();
                                // Copies the value as is, with no change to its Kind, unlike the
                                // folder dates, which are relabelled as UTC.
                                _discussionLastUpdatedUtc = _discussionLastUpdatedTime;
                            }
                            break;
                        case SystemDateUpdateOptions.Specified:
                            discussionBoardLastUpdatedDate = _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate;

                            try
                            {
                                // Parsed with the current culture, and no time-zone conversion
                                // follows.
                                _discussionLastUpdatedTime = DateTime.Parse(discussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                            }
                            catch (Exception ex)
                            {
                                // Records the setting, the exception text and the quoted value;
                                // the date falls back to MinValue.
                                strMsgDescription = br.abr()
                                        + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bnb()
                                        + ex.Message + br.acz()
                                        + StringFormat.Quotes(discussionBoardLastUpdatedDate);
                                _discussionLastUpdatedTime = DateTime.MinValue;
                                isValidFormat = false;
                            }
                            break;
                        case SystemDateUpdateOptions.ExternalColumn:
                            // Reset first so that a failed external read leaves MinValue.
                            _discussionLastUpdatedTime = DateTime.MinValue;
                            discussionBoardLastUpdatedDate = "";
                            // Needs a current metadata row; without one the br.bns() message is
                            // recorded.
                            if (_metadataRow != null)
                            {
                                // The setting names the external column, and a missing column
                                // produces a message naming it.
                                if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate))
                                {
                                    discussionBoardLastUpdatedDate = _metadataRow[_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    // Same pattern rule as the folder dates: blank after trimming
                                    // means a culture parse, otherwise an exact invariant-culture
                                    // match.
                                    string dateTimeFormat = _taskSettings.Lookup.DateFormat + br.acz() + _taskSettings.Lookup.TimeFormat;

                                    try
                                    {
                                        if (dateTimeFormat.Trim() == "")
                                        {
                                            _discussionLastUpdatedTime = DateTime.Parse(discussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            _discussionLastUpdatedTime = DateTime.ParseExact(discussionBoardLastUpdatedDate, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        strMsgDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(discussionBoardLastUpdatedDate);
                                        _discussionLastUpdatedTime = DateTime.MinValue;
                                        isValidFormat = false;
                                    }
                                }
                                else
                                {
                                    strMsgDescription =
                                    br.blc() + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bnr();
                                }
                            }
                            else
                            {
                                // This message differs from the one SetSystemDates records for a
                                // missing row, as it comes from br.bns().
                                strMsgDescription = br.bns();
                            }
                            break;
                    }
                    // The alternate is tried only when a message exists and a column mapping
                    // template is set.
                    if ((!string.IsNullOrEmpty(strMsgDescription)) && (_columnMappingSettings != null) && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        // When the alternate matches br.blf() (ignoring case), nothing is parsed
                        // and the date keeps the primary result.
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, br.blf(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                _discussionLastUpdatedTime = DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                isValidFormat = true;
                                // Appends a note to the existing message rather than replacing it,
                                // so the description keeps the original failure as well as the
                                // alternate used.
                                strMsgDescription = strMsgDescription + br.bnt() + _columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + br.ail();
                            }
                            catch (Exception ex)
                            {
                                isValidFormat = false;
                                // Appends the alternate value and its exception text to the
                                // original message; isValidFormat stays false.
                                strMsgDescription = strMsgDescription + br.bnu()
                                    + _columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + br.abs()
                                    + ex.Message;
                            }
                        }
                        else
                        {
                            // Appends a fixed note and marks the result valid, so the message is
                            // kept but no error is raised.
                            strMsgDescription = strMsgDescription + br.bnv();
                            isValidFormat = true;
                        }
                    }
                    // Any message, valid or not, is appended to the shared
                    // _metadataErrorDescription, so notes and errors from other steps build up in
                    // one string.
                    if (!string.IsNullOrEmpty(strMsgDescription))
                    {
                        _metadataErrorDescription = AppendActionString(_metadataErrorDescription, strMsgDescription);
                        // The error flag is raised only for unresolved failures. Because it is
                        // ORed, a successful fallback here never clears an earlier error.
                        if (!isValidFormat)
                        {
                            // After a non-empty message has been appended the description is
                            // non-empty, so this sets _isMetadataError to true.
                            _isMetadataError = (_isMetadataError || (_metadataErrorDescription != string.Empty));
                        }
                    }
                }
            }
            else
            {
                // Appends the status text and raises the shared metadata error flag.
                _metadataErrorDescription = AppendActionString(_metadataErrorDescription, serviceStatus);
                _isMetadataError = (_isMetadataError || (_metadataErrorDescription != string.Empty));
            }
        }


        /// <summary>
        /// Resolves the discussion last-updated date without a source folder, reporting into the
        /// same shared metadata description and flag as the folder overload. It uses the other
        /// status arguments and some different message pieces.
        /// </summary>
        private void SetSystemLastUpdatedDate()
        {
            string serviceStatus = "";
            bool isValidFormat = false;
            // Uses the status arguments of the modified-date check in SetSystemDates, which differ
            // from the folder overload.
            serviceStatus = CheckServiceStatusForSystemDate(false, false);
            if (serviceStatus == "")
            {
                // With the import flag off, the discussion fields and metadata error state are
                // left as they are.
                if (_columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate)
                {
                    string strMsgDescription = "";
                    string discussionBoardLastUpdatedDate = "";

                    switch (_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions)
                    {
                        case SystemDateUpdateOptions.NotApplicable:
                            _discussionLastUpdatedTime = DateTime.MinValue;
                            break;
                        case SystemDateUpdateOptions.SharePointColumn:
                            // There is no folder to read here, so this copies whatever
                            // _discussionLastUpdatedTime already holds into the UTC field. The
                            // folder overload sets that field in its own SharePointColumn case.
                            _discussionLastUpdatedUtc = _discussionLastUpdatedTime;
                            break;
                        case SystemDateUpdateOptions.Specified:
                            discussionBoardLastUpdatedDate = _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate;
                            // As in the other overload, a fixed date is parsed with the current
                            // culture, so the same text gives the same result in both overloads.
                            string strDateTime = _taskSettings.Lookup.DateFormat + br.acz() + _taskSettings.Lookup.TimeFormat;

                            try
                            {
                                if (strDateTime.Trim() == "")
                                {
                                    _discussionLastUpdatedTime = DateTime.Parse(discussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                }
                                else
                                {
                                    _discussionLastUpdatedTime = DateTime.Parse(discussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                }
                            }
                            catch (Exception ex)
                            {
                                // On failure the message names the setting and the exception, and
                                // the date falls back to MinValue.
                                strMsgDescription = br.abr()
                                        + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bnb()
                                        + ex.Message;
                                _discussionLastUpdatedTime = DateTime.MinValue;
                                isValidFormat = false;
                            }
                            break;
                        case SystemDateUpdateOptions.ExternalColumn:
                            // Reset first so that every failure below leaves MinValue.
                            _discussionLastUpdatedTime = DateTime.MinValue;
                            discussionBoardLastUpdatedDate = "";
                            if (_metadataRow != null)
                            {
                                // A missing external column is reported with trailing text from
                                // br.bld(), which differs from the folder overload's.
                                if (_metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate))
                                {
                                    discussionBoardLastUpdatedDate = _metadataRow[_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate].ToString();
                                    // A blank trimmed pattern means a culture parse; otherwise the
                                    // value must match the trimmed pattern exactly under the
                                    // invariant culture.
                                    string dateTimeFormat = _taskSettings.Lookup.DateFormat + br.acz() + _taskSettings.Lookup.TimeFormat;

                                    try
                                    {
                                        if (dateTimeFormat.Trim() == "")
                                        {
                                            _discussionLastUpdatedTime = DateTime.Parse(discussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                        }
                                        else
                                        {
                                            _discussionLastUpdatedTime = DateTime.ParseExact(discussionBoardLastUpdatedDate, dateTimeFormat.Trim(), CultureInfo.InvariantCulture);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        strMsgDescription = br.abr()
                                            + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bnb()
                                            + ex.Message + br.acz()
                                            + StringFormat.Quotes(discussionBoardLastUpdatedDate);
                                        _discussionLastUpdatedTime = DateTime.MinValue;
                                        isValidFormat = false;
                                    }
                                }
                                else
                                {
                                    strMsgDescription =
                                    br.blc() + _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate + br.bld();
                                }
                            }
                            else
                            {
                                // The missing-row message here comes from br.bln(), which differs
                                // from the folder overload's.
                                strMsgDescription = br.bln();
                            }
                            break;
                    }
                    // Same fallback condition as the folder overload: a message exists and a
                    // column mapping template is set.
                    if ((!string.IsNullOrEmpty(strMsgDescription)) && (_columnMappingSettings != null) && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, br.blf(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                // A successful alternate adds no note here, so the original
                                // failure text is still appended below, but without raising the
                                // error flag.
                                _discussionLastUpdatedTime = DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate, CultureInfo.CurrentCulture);
                                isValidFormat = true;
                            }
                            catch (Exception ex)
                            {
                                isValidFormat = false;
                                // Appends the alternate value and its exception text;
                                // isValidFormat stays false, so the error flag is raised below.
                                strMsgDescription = strMsgDescription + br.cnr()
                                    + _columnMappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate + br.abs()
                                    + ex.Message;
                            }
                        }
                        else
                        {
                            // Appends a fixed note from br.bno() and treats the outcome as valid.
                            strMsgDescription = strMsgDescription + br.bno();
                            isValidFormat = true;
                        }
                    }
                    // Every message is appended to the shared description; only an unresolved
                    // failure raises _isMetadataError.
                    if (!string.IsNullOrEmpty(strMsgDescription))
                    {
                        _metadataErrorDescription = AppendActionString(_metadataErrorDescription, strMsgDescription);
                        if (!isValidFormat)
                        {
                            _isMetadataError = (_isMetadataError || (_metadataErrorDescription != string.Empty));
                        }
                    }
                }
            }
            else
            {
                // Appends the status text and sets the shared error flag, which stays true once
                // set.
                _metadataErrorDescription = AppendActionString(_metadataErrorDescription, serviceStatus);
                _isMetadataError = (_isMetadataError || (_metadataErrorDescription != string.Empty));
            }
        }

        #endregion
    }

}
