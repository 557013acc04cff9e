/*
 * Fills one shared, lazily created rule row (_metadataRuleRow, built from _metadataRuleTable) with
 * the values that metadata rules are later checked against for the item being migrated. One method
 * copies a whole metadata row into it by position. Another writes fixed columns for dates, size,
 * names, users and URLs. Two overloads, one for files and one for folders, convert each source
 * metadata field by its destination type into a column named after the field plus "_XPlicaValue".
 * Every method does nothing unless _applyMigrationCondition is set and the table exists, and the
 * methods share the row, so later calls overwrite what earlier calls wrote. Failures are logged,
 * not thrown.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Security.Principal;
    using System.Security.AccessControl;
    using System.IO;

    using Pelvera.DMS;
    using Pelvera.DMS.Metadata;
    using Pelvera.DMS.Clients;
    using Pelvera.DMS.Storages;
    using Pelvera.DMS.Authentication;
    using Pelvera.Licensing;
    using Pelvera.Licensing.Types;
    using static Pelvera.Windows.Application.Logging.ErrorLog;
    using Pelvera.XPlica.Exporting;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.MapManagement;
    using Pelvera.XPlica.Exporting.AccountManagement;
    using Pelvera.SharePoint.CmsClient;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using System.Data;
    using Microsoft.SharePoint.Client;

    using SP = Microsoft.SharePoint.Client;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;

    /// <summary>
    /// Class to do migration from ListManagement to SharePoint.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Private[Metadata Rule]
        /// <summary>
        /// Copy csv data.
        /// </summary>
        /// <param name="metadataRow"></param>
        private void CopyMetadataRowIntoMetadataRuleRow(DataRow metadataRow)
        {
            // The whole copy is skipped unless migration conditions are enabled, so with the flag
            // off the rule row is never created or touched by this method.
            if (_applyMigrationCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        // The row is created on first use and then reused, so values from earlier
                        // copy calls stay in it until overwritten; NewRow gives a row with the
                        // table's columns that is not yet added to the table.
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }
                        // A null metadata row leaves the rule row as it was, apart from the
                        // possible creation above.
                        if (metadataRow != null)
                        {
                            // ItemArray assigns values by position, not by column name, so the
                            // source row must list its columns in the same order as the rule
                            // table; an array longer than the rule table's column count raises an
                            // exception, which the catch below logs. Any value another copy method
                            // wrote earlier is replaced wherever the array covers that position.
                            _metadataRuleRow.ItemArray = metadataRow.ItemArray;
                        }
                    }
                }
                catch (Exception exception)
                {
                    // Only the exception message is logged; the rule row is left partly or wholly
                    // filled and no exception reaches the caller.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_CSVDATAROW_METADATARULEROW, exception.Message);
                }
            }
        }

        /// <summary>
        /// Copy default values of SP.
        /// </summary>
        /// <param name="timeCreated">Time Created.</param>
        /// <param name="timeModified">Time Modified.</param>
        /// <param name="fileSize">File Size in Bytes.</param>
        /// <param name="itemName">Item Name.</param>
        /// <param name="fileContentTypeName">File Content Type Name.</param>
        /// <param name="fileType">File Type</param>
        /// <param name="fileNameWithoutExtension">File Name Without Extension</param>
        /// <param name="fileApprovalStatus">File Approval Status.</param>
        /// <param name="fileModifiedBy">File Modified By.</param>
        /// <param name="fileCreatedBy">File Created By.</param>
        /// <param name="baseType">Base Type.</param>
        /// <param name="listType">LIst Type.</param>
        /// <param name="isFolder">Is it a folder True or False.</param>
        /// <param name="folderRelativeUrl">Folder Relative Url.</param>
        /// <param name="depth">Depth.</param>
        /// <param name="listName">List Name.</param>
        /// <param name="serverRelativeURL">Server Relative URL.</param>
        /// <param name="itemRelativeURL">Item Relative URL.</param>
        /// <param name="itemRelativeBaseURL">Item Relative Base URL.</param>
        private void CopyDefaultValueIntoMetadataRuleRow(DateTime timeCreated, DateTime timeModified,
                                                         double fileSize, string itemName, string fileContentTypeName, string fileType,
                                                         string fileNameWithoutExtension, string fileApprovalStatus, string fileModifiedBy,
                                                         string fileCreatedBy, string baseType, string listType, bool isFolder, string folderRelativeUrl,
                                                         double depth, string listName, string serverRelativeURL, string itemRelativeURL, string itemRelativeBaseURL)
        {
            // These start at MinValue and are only replaced inside the guarded block; the date
            // columns below always get the date part computed from the parameters.
            DateTime timeCreatedDate = DateTime.MinValue;
            DateTime timeModifiedDate = DateTime.MinValue;

            // Same guard as the other copy methods: with migration conditions off, none of the
            // default columns are written.
            if (_applyMigrationCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        // ToLocalTime converts UTC or unspecified-kind values to local time and
                        // leaves local-kind values unchanged, and .Date then drops the time, so a
                        // UTC value late in the evening can land on the next local day.
                        timeCreatedDate = timeCreated.ToLocalTime().Date;
                        timeModifiedDate = timeModified.ToLocalTime().Date;
                            
                        // The date columns get a short date string in the current culture, while
                        // the matching time columns get the full DateTime as passed, not converted
                        // to local time.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCE_CREATED] = timeCreatedDate.ToShortDateString();
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCE_CREATED_TIME] = timeCreated;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCE_MODIFIED] = timeModifiedDate.ToShortDateString();
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCE_MODIFIED_TIME] = timeModified;
                        // The size is stored through GetSizeFromBytesToKB, and the same converted
                        // value is written again into FILESIZE further down.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCESIZE] = this.GetSizeFromBytesToKB(fileSize);
                        // Both name columns are cleared first so that a folder row never keeps a
                        // file name from a previous item, and the reverse; the isFolder branch
                        // then fills exactly one of them.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCEFILENAME] = String.Empty; 
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCEFOLDERNAME] = String.Empty;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCERELATIVEPATH] = folderRelativeUrl;
                        // The depth is stored as passed, and the same value goes into
                        // DEPARTMENTDEPTH below.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCEDEPTH] = depth;

                        // Folders put itemName into the folder-name column and files into the
                        // file-name column; the other column stays empty.
                        if (isFolder)
                        {
                            _metadataRuleRow[XPlicaListManagement15.Resource.SOURCEFOLDERNAME] = itemName;
                        }
                        else
                        {
                            _metadataRuleRow[XPlicaListManagement15.Resource.SOURCEFILENAME] = itemName;
                        }

                        _metadataRuleRow[XPlicaListManagement15.Resource.SOURCECONTENTTYPENAME] = fileContentTypeName;

                       
                        // A second set of columns gets the same created/modified dates, times,
                        // size, names and relative path, so rules written against either set of
                        // names see identical values.
                        _metadataRuleRow[XPlicaListManagement15.Resource.BIRTHDATE] = timeCreatedDate.ToShortDateString();
                        _metadataRuleRow[XPlicaListManagement15.Resource.BIRTHTIME] = timeCreated;
                        _metadataRuleRow[XPlicaListManagement15.Resource.MODIFIEDDATE] = timeModifiedDate.ToShortDateString();
                        _metadataRuleRow[XPlicaListManagement15.Resource.MODIFIEDTIME] = timeModified;

                        _metadataRuleRow[XPlicaListManagement15.Resource.FILESIZE] = this.GetSizeFromBytesToKB(fileSize);

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_FILENAME] = String.Empty;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_FOLDERNAME] = String.Empty;

                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTFOLDERRELATIVEPATH] = folderRelativeUrl;
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTDEPTH] = depth;

                        // Same folder or file choice as above, applied to the second set of name
                        // columns, which were also cleared just before.
                        if (isFolder)
                        {
                            _metadataRuleRow[XPlicaListManagement15.Resource.SP_FOLDERNAME] = itemName;
                        }
                        else
                        {
                            _metadataRuleRow[XPlicaListManagement15.Resource.SP_FILENAME] = itemName;
                        }

                        _metadataRuleRow[XPlicaListManagement15.Resource.FILECONTENTTYPENAME] = fileContentTypeName;

                        // For a claims-style login such as "prefix<separator>name", everything
                        // after the first separator is kept, giving "name", before it is resolved
                        // to a display name; null or empty users skip this and are stored as they
                        // are.
                        if (!String.IsNullOrEmpty(fileCreatedBy))
                        {
                            if (fileCreatedBy.Contains(XPlicaListManagement15.Resource.CLAIMSEPARATOR))
                                fileCreatedBy = fileCreatedBy.Substring(fileCreatedBy.IndexOf(XPlicaListManagement15.Resource.CLAIMSEPARATOR) + 1);

                            // The parameter is overwritten with the display name returned by the
                            // source server's query service, so all user columns below hold the
                            // resolved name, not the login.
                            fileCreatedBy = _sourceList.Server.ShimsQueryService.GetUserName(fileCreatedBy, UserNameQueryType.DisplayName);
                        }

                        // Modified-by goes through the same separator stripping and display-name
                        // lookup as created-by.
                        if (!String.IsNullOrEmpty(fileModifiedBy))
                        {
                            if (fileModifiedBy.Contains(XPlicaListManagement15.Resource.CLAIMSEPARATOR))
                                fileModifiedBy = fileModifiedBy.Substring(fileModifiedBy.IndexOf(XPlicaListManagement15.Resource.CLAIMSEPARATOR) + 1);

                            fileModifiedBy = _sourceList.Server.ShimsQueryService.GetUserName(fileModifiedBy, UserNameQueryType.DisplayName);
                        }

                        // These are written even when the user is null or empty, in which case the
                        // column gets that null or empty value.
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTCREATEDBY] = fileCreatedBy;
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTMODIFIEDBY] = fileModifiedBy;
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTFILETYPE] = fileType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTSHORTFILENAME] = fileNameWithoutExtension;
                        _metadataRuleRow[XPlicaListManagement15.Resource.DEPARTMENTCONTENTSTATUS] = fileApprovalStatus;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_BASETYPE] = baseType;

                        // Source and destination list type and name columns both receive the same
                        // listType and listName.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SOURCELISTTYPE] = listType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SOURCELISTNAME] = listName;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_DESTINATIONLISTTYPE] = listType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_DESTINATIONLISTNAME] = listName;

                        // The three URL parameters are stored unchanged, here and again in the _CR
                        // columns below.
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SERVERRELATIVEURL] = serverRelativeURL;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_ITEMRELATIVEURL] = itemRelativeURL;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_ITEMRELATIVEBASEURL] = itemRelativeBaseURL;

                        // The _CR columns repeat the user, type, short name, status, list and URL
                        // values exactly, so the rule table must contain both the plain and the
                        // _CR column names; a missing column raises an exception and stops the
                        // copy at that point.
                        _metadataRuleRow[XPlicaListManagement15.Resource.CR_DEPARTMENTCREATEDBY] = fileCreatedBy;
                        _metadataRuleRow[XPlicaListManagement15.Resource.CR_DEPARTMENTMODIFIEDBY] = fileModifiedBy;
                        _metadataRuleRow[XPlicaListManagement15.Resource.CR_DEPARTMENTFILETYPE] = fileType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.CR_DEPARTMENTSHORTFILENAME] = fileNameWithoutExtension;
                        _metadataRuleRow[XPlicaListManagement15.Resource.CR_DEPARTMENTCONTENTSTATUS] = fileApprovalStatus;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_BASETYPE_CR] = baseType;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SOURCELISTTYPE_CR] = listType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SOURCELISTNAME_CR] = listName;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_DESTINATIONLISTTYPE_CR] = listType;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_DESTINATIONLISTNAME_CR] = listName;

                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_SERVERRELATIVEURL_CR] = serverRelativeURL;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_ITEMRELATIVEURL_CR] = itemRelativeURL;
                        _metadataRuleRow[XPlicaListManagement15.Resource.SP_ITEMRELATIVEBASEURL_CR] = itemRelativeBaseURL;

                    }
                }
                catch (Exception exception)
                {
                    // An exception stops the remaining assignments and is only logged, so columns
                    // before the failing one keep their new values and later columns keep whatever
                    // they held before.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_DEFAULTVALUE_METADATARULEROW, exception.Message);
                }
            }
        }

        /// <summary>
        /// Copy file column to metadata rule row.
        /// </summary>
        /// <param name="file"></param>
        private void CopyCustomColumnsIntoMetadataRuleRow(Pelvera.SharePoint.Remoting.SPFile file)
        {
            // These locals are declared outside the try blocks so that both catch handlers can log
            // the last field value and field type that were being processed.
            DateTime dateTimeValue = DateTime.MinValue;
            string key = string.Empty;
            string fieldType = string.Empty;
            string value = string.Empty;

            // Nothing is copied when migration conditions are off or the rule table is missing; in
            // either case the row is not created.
            if (_applyMigrationCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        // The inner pass over the source list's metadata fields runs once for each
                        // entry in the task's field-name collection, so an empty collection leaves
                        // every custom column untouched.
                        foreach (FieldNameCollection fieldNameCollection in _taskSettings.FieldNameCollection)
                        {
                            foreach (MetadataField metaDataField in _sourceList.MetadataFields)
                            {
                                try
                                {
                                    // The TRANSFER_METADATA field is skipped and gets no
                                    // _XPlicaValue column entry.
                                    if (metaDataField.InternalColumnName != XPlicaListManagement15.Resource.TRANSFER_METADATA)
                                    {
                                        key = metaDataField.InternalColumnName;
                                        fieldType = metaDataField.FieldType;
                                        // Convert.ToString turns a null metadata value into an
                                        // empty string, so an absent value reaches the type
                                        // branches below as "" and most of them store DBNull.
                                        value = Convert.ToString(file.Metadata[key]);

                                        // The branch is chosen by the destination field type, not
                                        // the source FieldType; FieldType is only kept for the
                                        // error log.
                                        if (metaDataField.DestinationFieldType == Resource.SP_DATETIMEFIELDTYPE)
                                        {
                                            // AssumeUniversal with AdjustToUniversal reads text
                                            // without an offset as UTC and returns a UTC value;
                                            // for example 23:30 with an offset of -60 minutes
                                            // becomes 00:30 of the next day, so the stored short
                                            // date moves forward one day.
                                            if (DateTime.TryParse(value,
                                                    CultureInfo.InvariantCulture,
                                                    DateTimeStyles.AssumeUniversal |
                                                    DateTimeStyles.AdjustToUniversal, out dateTimeValue))
                                            {
                                                // Source is local time; subtract the destination time offset.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = dateTimeValue.AddMinutes(-_destinationList.CurrentTimeOffset).ToShortDateString();
                                            }
                                            else
                                            {
                                                // Unparseable or empty dates are stored as DBNull
                                                // instead of MinValue, so a rule sees no value at
                                                // all.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_CURRENCYFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // Parsing uses the invariant culture, so text that
                                                // is not a plain invariant number throws; the inner
                                                // catch logs it and the column keeps whatever it
                                                // held before this call.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    Convert.ToDouble(double.Parse(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_NUMBERFIELDTYPE)
                                        {
                                            // Number fields are handled in the same way as
                                            // currency: parsed with the invariant culture as a
                                            // double, or DBNull when empty.
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    Convert.ToDouble(double.Parse(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_BOOLEANFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // Only an exact, case-sensitive match with the true
                                                // string gives the true value; any other non-empty
                                                // text, including other spellings of true, becomes
                                                // the false value.
                                                if (value == Resource.SP_STRINGBOOLEANVALUE_TRUE)
                                                {
                                                    _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = Resource.SP_BOOLEANVALUE_TRUE;
                                                }
                                                else
                                                {
                                                    _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = Resource.SP_BOOLEANVALUE_FALSE;
                                                }
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_USERFIELDTYPE)
                                        {
                                            // A claims-prefixed user value is cut to the text
                                            // after the first separator before lookup, in the same
                                            // way as the created-by and modified-by defaults.
                                            if (value.Contains(XPlicaListManagement15.Resource.CLAIMSEPARATOR))
                                            {
                                                value = value.Substring(value.IndexOf(XPlicaListManagement15.Resource.CLAIMSEPARATOR) + 1);
                                            }

                                            // The lookup runs even for an empty value; the column
                                            // gets DBNull whenever the returned display name is
                                            // null or empty.
                                            value = _sourceList.Server.ShimsQueryService.GetUserName(value, UserNameQueryType.DisplayName);

                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = value;
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_MULTICHOICEFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // Non-empty multi-choice text is reformatted by
                                                // CAMLSettings.GetMultiTypePropertyValue before
                                                // storage.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = CAMLSettings.GetMultiTypePropertyValue(value);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_METADATAFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // For managed metadata, one leading and one trailing
                                                // separator are removed (two characters each), and
                                                // every remaining inner separator is replaced by
                                                // SEPARATOR; for example "<T>a<T>b<T>" becomes
                                                // "a<S>b".
                                                if (value.StartsWith(Resource.TAXONOMIESSEPARATOR))
                                                {
                                                    value = value.Substring(2);
                                                }
                                                if (value.EndsWith(Resource.TAXONOMIESSEPARATOR))
                                                {
                                                    value = value.Substring(0, value.Length - 2);
                                                }
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    value.Replace(Resource.TAXONOMIESSEPARATOR, Resource.SEPARATOR);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else
                                        {
                                            // The null test is made on the raw metadata, but the
                                            // stored value is the converted string, so a non-null
                                            // value that converts to "" is stored as an empty
                                            // string rather than DBNull.
                                            if (file.Metadata[metaDataField.InternalColumnName] != null)
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = value;
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                    }
                                }
                                catch (Exception exception)
                                {
                                    // The per-field catch logs the item URL, message, value and
                                    // field type, then moves on to the next field, so one bad
                                    // value does not stop the remaining columns from being copied.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_METADATARULEROW,
                                                file.ClientRelativeUrl, exception.Message, value, fieldType);
                                }
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    // This outer catch handles failures outside the per-field handler, such as row
                    // creation or enumerating the collections; value and fieldType hold whatever
                    // the last processed field left in them.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_METADATARULEROW,
                                file.ClientRelativeUrl, exception.Message, value, fieldType);
                }
            }
        }

        /// <summary>
        /// Copy Metadata To Rule Row.
        /// </summary>
        /// <param name="folder"></param>
        private void CopyCustomColumnsIntoMetadataRuleRow(Pelvera.SharePoint.Remoting.SPFolder folder)
        {
            // Same flow as the file overload, but it reads folder metadata and logs under
            // folder-specific resource keys.
            DateTime dateTimeValue = DateTime.MinValue;
            string key = string.Empty;
            string fieldType = string.Empty;
            string value = string.Empty;

            if (_applyMigrationCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        // As in the file overload, the field pass repeats for each entry of the
                        // task's field-name collection, so an empty collection copies nothing.
                        foreach (FieldNameCollection fieldNameCollection in _taskSettings.FieldNameCollection)
                        {
                            foreach (MetadataField metaDataField in _sourceList.MetadataFields)
                            {
                                try
                                {
                                    if (metaDataField.InternalColumnName != XPlicaListManagement15.Resource.TRANSFER_METADATA)
                                    {
                                        key = metaDataField.InternalColumnName;
                                        fieldType = metaDataField.FieldType;
                                        // A null folder metadata value becomes "" here, which
                                        // sends most branches below to DBNull.
                                        value = Convert.ToString(folder.Metadata[key]);

                                        if (metaDataField.DestinationFieldType == Resource.SP_DATETIMEFIELDTYPE)
                                        {
                                            if (DateTime.TryParse(value,
                                                    CultureInfo.InvariantCulture,
                                                    DateTimeStyles.AssumeUniversal |
                                                    DateTimeStyles.AdjustToUniversal, out dateTimeValue))
                                            {
                                                // The parsed UTC value is shifted by the destination
                                                // offset in minutes before the short date is taken;
                                                // for example 2:00 with an offset of 180 minutes
                                                // becomes 23:00 of the previous day.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = dateTimeValue.AddMinutes(-_destinationList.CurrentTimeOffset).ToShortDateString();
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_CURRENCYFIELDTYPE)
                                        {
                                            // The emptiness test uses the converted string, so a
                                            // null raw value never reaches the parse below.
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // The raw metadata is read again here instead of the
                                                // converted text, and it is parsed with the invariant
                                                // culture.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    Convert.ToDouble(double.Parse(folder.Metadata[metaDataField.InternalColumnName].ToString(), CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_NUMBERFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // Like the file version, this parses with the
                                                // invariant culture, so "1.5" reads as one and a
                                                // half on any machine, and a comma decimal separator
                                                // does not.
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    double.Parse(folder.Metadata[metaDataField.InternalColumnName].ToString(), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_BOOLEANFIELDTYPE)
                                        {
                                            // Boolean handling matches the file overload: an exact
                                            // true string gives the true value, other text gives
                                            // false, and empty gives DBNull.
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                if (value == Resource.SP_STRINGBOOLEANVALUE_TRUE)
                                                {
                                                    _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = Resource.SP_BOOLEANVALUE_TRUE;
                                                }
                                                else
                                                {
                                                    _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = Resource.SP_BOOLEANVALUE_FALSE;
                                                }
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_USERFIELDTYPE)
                                        {
                                            // User values are stripped after the first claims
                                            // separator and resolved to a display name, the same
                                            // as for files.
                                            if (value.Contains(XPlicaListManagement15.Resource.CLAIMSEPARATOR))
                                            {
                                                value = value.Substring(value.IndexOf(XPlicaListManagement15.Resource.CLAIMSEPARATOR) + 1);
                                            }

                                            value = _sourceList.Server.ShimsQueryService.GetUserName(value, UserNameQueryType.DisplayName);

                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = value;
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_MULTICHOICEFIELDTYPE)
                                        {
                                            // Multi-choice text is formatted through CAMLSettings;
                                            // empty text gives DBNull.
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = CAMLSettings.GetMultiTypePropertyValue(value);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else if (metaDataField.DestinationFieldType == Resource.SP_METADATAFIELDTYPE)
                                        {
                                            if (!String.IsNullOrEmpty(value))
                                            {
                                                // Taxonomy text has its outer separators trimmed and
                                                // its inner separators replaced, the same as for
                                                // files.
                                                if (value.StartsWith(Resource.TAXONOMIESSEPARATOR))
                                                {
                                                    value = value.Substring(2);
                                                }
                                                if (value.EndsWith(Resource.TAXONOMIESSEPARATOR))
                                                {
                                                    value = value.Substring(0, value.Length - 2);
                                                }
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] =
                                                    value.Replace(Resource.TAXONOMIESSEPARATOR, Resource.SEPARATOR);
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                        else
                                        {
                                            // This fallback stores the raw value's own ToString
                                            // result, while the file overload stores the
                                            // Convert.ToString text.
                                            if (folder.Metadata[metaDataField.InternalColumnName] != null)
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = folder.Metadata[metaDataField.InternalColumnName].ToString();
                                            }
                                            else
                                            {
                                                _metadataRuleRow[metaDataField.InternalColumnName + "_XPlicaValue"] = System.DBNull.Value;
                                            }
                                        }
                                    }
                                }
                                catch (Exception exception)
                                {
                                    // Per-field failures are logged with the folder URL, and
                                    // processing continues with the next metadata field.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_FOLDERRROWFROMFILEROWFOLDER,
                                                folder.ClientRelativeUrl, exception.Message, value, fieldType);
                                }
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    // A failure outside the per-field loop ends the copy for this folder; only the
                    // message and last field details are logged, and the row keeps any columns
                    // already written.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.Resource.COMMON_ERROR, XPlicaListManagement15.Resource.COPY_METADATA_FOLDERROW,
                                                    folder.ClientRelativeUrl, exception.Message, value, fieldType);
                }
            }
        }
        #endregion
    }
}
