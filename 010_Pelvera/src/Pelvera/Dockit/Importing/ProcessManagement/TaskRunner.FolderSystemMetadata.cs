/*
 * Works out the four system values a folder gets on import: its created date, modified date,
 * creator and modifier. The inputs are the task's mapping settings, a per-item metadata dictionary
 * and the folder's source path. Each Assign method first runs a service status check. If the
 * matching Import flag is on, it picks a source by the configured option, falls back to a
 * configured alternate when that source leaves a message, and logs each problem. Every method
 * builds a new FolderSystemDateMetadata and sets FieldValue and SecondaryValue after its try
 * block, so a caught and logged exception still returns a result. The date methods return a local
 * DateTime and its UTC form, and the user methods return a system user ID and identity resolved
 * through the list's site.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Pelvera.Dockit.Common;
using Pelvera.DMS;
using Pelvera.DMS.Exporting;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.ADMService;
using Pelvera.SharePoint.WSSService;
using Pelvera.Windows.Application.Logging;
using ImportingService = Pelvera.SharePoint.Importing.ImportingService;
using System.Globalization;
using Pelvera.DMS.CacheManagement;
using Pelvera.SharePoint.Utilities;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.JDocitLibrary.DatabaseSchema;
using Pelvera.SharePoint.Remoting.JDocitLibrary.ApplicationManagement;
using Pelvera.SharePoint.Remoting.JDocitLibrary.SearchManagement;
using Pelvera.SharePoint.DocumentLibrary.DataAccessManagement;
using Pelvera.SharePoint.ApplicationManagement;
using Pelvera.SharePoint.Remoting.JDocitLibrary.TaskManagement;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Assigns Folder Created date based on  the metadata settings in the metadata container.
        /// </summary>
        /// <param name="metadata">Metadata Parameters</param>
        FolderSystemDateMetadata AssignFolderCreatedDate(Dictionary<string, object> metadata, string absoluteSourcePath)
        {
            // isWarning starts true in this method and nothing below sets it false, so any message
            // built in the mapping branch is stored as Warning; AssignFolderModifiedDate starts it
            // false instead.
            bool isWarning = true;
            string sWarningOrError = String.Empty;
            // systemDate starts at the current local time and changes only where a branch below
            // assigns it, so when settings are null, the import flag is off or the service check
            // fails, FieldValue is the moment this method ran.
            DateTime systemDate = DateTime.Now;
            // universalSystemDate stays MinValue unless a date is read from the source folder's
            // properties without any message; no other option fills SecondaryValue.
            DateTime universalSystemDate = DateTime.MinValue;
            FolderSystemDateMetadata folderSystemDateMetadata = null;
            Dictionary<string, object> metaDataInfo = null;
            string path = string.Empty;

            try
            {
                folderSystemDateMetadata = new FolderSystemDateMetadata();
                metaDataInfo = metadata;
                path = absoluteSourcePath;
                folderSystemDateMetadata.MetadataName = Constants.FOLDERCREATEDON;
                // With no mapping settings nothing is checked or logged, and the result carries
                // only the name, the starting current time and MinValue.
                if (_mappingSettings != null)
                {
                    // A non-empty return from the service check skips all mapping and becomes the
                    // ErrorMessage through AppendActionString; the second argument is true here
                    // and false in AssignFolderModifiedDate.
                    sWarningOrError = CheckServiceStatusForSystemDate(false, true);
                    if (String.IsNullOrEmpty(sWarningOrError))
                    {
                        #region If Folder Created on have a mappping
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedDate)
                        {
                            DateTime sysDate;
                            string folderCreatedDate = String.Empty;

                            #region Folder Created On have a  URL Value Mapping 
                            // Each option sets systemDate and, on trouble, puts a message in
                            // sWarningOrError; a non-empty message after the switch is what sends
                            // control into the alternate-value fallback. An option value not
                            // listed here, such as UseFunction, leaves systemDate at the current
                            // time with no message.
                            switch (_mappingSettings.MetadataSettings.FolderCreatedDateOptions)
                            {
                                case SystemDateUpdateOptions.None:
                                    // None yields MinValue with no message, so the fallback never
                                    // runs and FieldValue is MinValue.
                                    systemDate = DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.FileSystem:
                                case SystemDateUpdateOptions.CustomProperty:

                                    #region Get Folder Created On from Path's Source Property
                                    sysDate = DateTime.MinValue;
                                    // Orphanage report tasks never read folder properties; they
                                    // get a fixed message instead, which forces the fallback.
                                    if (_taskType != Constants.ORPHANAGEREPORT)
                                    {
                                        try
                                        {
                                            // FetchFolderProperties returns the property text and
                                            // reports its own problem through the out message. The
                                            // text is parsed with the current culture, and a fetch
                                            // or parse exception replaces that message with one
                                            // holding the exception text and the mapped property
                                            // name.
                                            sysDate = DateTime.Parse(FetchFolderProperties(_mappingSettings.MetadataSettings.FolderCreatedDate, path, out sWarningOrError), System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        catch (Exception exc)
                                        {
                                            sWarningOrError = "Import error while fetching Folder Created On from the given source." + exc.Message + "\nMapping folder property:\t" + _mappingSettings.MetadataSettings.FolderCreatedDate + "\nResolution: Creating folder with default System Date.";
                                        }
                                    }
                                    else
                                        sWarningOrError = "Folder Created Date mapping is unavailable / invalid in settings. Creating folder with alternate value or default system date.";
                                    // The parsed date is used only when no message was produced;
                                    // otherwise systemDate keeps its starting current time, which
                                    // is what remains if no alternate date is configured.
                                    if (string.IsNullOrEmpty(sWarningOrError))
                                    {
                                        systemDate = sysDate;
                                        // ToUniversalTime treats a parsed value without an offset
                                        // as local time, so SecondaryValue differs from FieldValue
                                        // by the machine's UTC offset for that date.
                                        universalSystemDate = sysDate.ToUniversalTime();
                                    }
                                    #endregion Get Folder Created On from Path's Source Property

                                    break;
                                case SystemDateUpdateOptions.MetadataFileColumn:

                                    #region Get Folder Created On from metadata container
                                    // Reset to MinValue before the lookup, so a null or empty
                                    // metadata dictionary leaves MinValue with no message; the
                                    // fallback is then skipped and MinValue is returned.
                                    systemDate = DateTime.MinValue;
                                    if (metaDataInfo != null && metaDataInfo.Count > 0)
                                    {
                                        // The dictionary is searched with the mapped column name
                                        // lowercased, so only lowercase keys match: a mapping
                                        // named "FolderDate" finds an entry keyed "folderdate" but
                                        // not one keyed "FolderDate".
                                        if (metaDataInfo.ContainsKey(_mappingSettings.MetadataSettings.FolderCreatedDate.ToLower()))
                                            folderCreatedDate = metaDataInfo[_mappingSettings.MetadataSettings.FolderCreatedDate.ToLower()].ToString();
                                        else
                                        {
                                            // A missing column still goes through parsing, using
                                            // the current time's text. The message set here is
                                            // already non-empty, and a parse failure only replaces
                                            // it with another, so the fallback runs either way.
                                            folderCreatedDate = DateTime.Now.ToString();
                                            sWarningOrError = Constants.COLUMNCOULDNOTBEFOUND + _mappingSettings.MetadataSettings.FolderCreatedDate + Constants.SYSTEMDATEIMPORTWARNING;
                                        }

                                        // The configured date and time formats are joined by a
                                        // space. If both are empty, the result trims to "" and
                                        // culture-based Parse is used; otherwise ParseExact uses
                                        // the trimmed pattern. Example: "dd/MM/yyyy" with an empty
                                        // time format gives "dd/MM/yyyy " and trims to
                                        // "dd/MM/yyyy", so a value that carries a time part fails
                                        // to parse.
                                        string format = _dateFormat + " " + _timeFormat;

                                        // A null or whitespace-only value is treated as empty and
                                        // produces a message instead of a parse attempt, leaving
                                        // systemDate at MinValue.
                                        if (!(folderCreatedDate == null || String.IsNullOrEmpty(folderCreatedDate.Trim())))
                                        {
                                            #region Convert String to DateTime
                                            try
                                            {
                                                if (format.Trim() == "")
                                                {
                                                    systemDate = DateTime.Parse(folderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    // ParseExact reads the pattern with the invariant
                                                    // culture, so separators and names must match
                                                    // invariant rules whatever the machine's culture is,
                                                    // unlike the Parse branch above.
                                                    systemDate = DateTime.ParseExact(folderCreatedDate, format.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                // The exception text, mapped column name and raw
                                                // value go into the message, and systemDate goes
                                                // back to MinValue, which stays the result if no
                                                // alternate is configured.
                                                sWarningOrError = "Import error while dealing folder created on from the given source." + exc.Message + "\nMapping folder property:\t" + _mappingSettings.MetadataSettings.FolderCreatedDate + "\nMapped Extended Attribute Value:\t" + folderCreatedDate + "\nResolution: Creating folder with Path source or default system date.";
                                                systemDate = DateTime.MinValue;
                                            }
                                            #endregion Convert String to DateTime                                
                                        }
                                        else
                                            sWarningOrError = "Source metadata column is empty. Resolution: Creating folder with Path source or default system date.";
                                    }
                                    break;
                                #endregion Get Folder Created On from metadata container
                                case SystemDateUpdateOptions.UseSpecifiedValue:

                                    #region If Folder Created Date mapped to Static Value
                                    // For a static value, the mapped setting itself holds the date
                                    // text, and it is parsed with the current culture; a failure
                                    // leaves MinValue and a message.
                                    systemDate = DateTime.MinValue;
                                    try
                                    {
                                        systemDate = DateTime.Parse(_mappingSettings.MetadataSettings.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception exp)
                                    {
                                        systemDate = DateTime.MinValue;
                                        sWarningOrError = "Import error while dealing folder created on from the given source." + exp.Message + "\nMapped Static Value:\t" + _mappingSettings.MetadataSettings.FolderCreatedDate + "\nResolution: Creating folder with default system date.";
                                    }
                                    break;
                                #endregion If Folder Created Date mapped to Static Value 
                            }
                            #endregion Folder Created On have a  URL Value Mapping
                            // Any message left by the switch is logged under
                            // Import_Mapping_Warning first, and then a configured alternate date,
                            // if any, replaces systemDate.
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Mapping_Warning", sWarningOrError);
                                if (!String.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFolderCreatedDate))
                                {
                                    // systemDate is cleared before the attempt, so a failing
                                    // alternate returns MinValue together with the alternate's
                                    // error message.
                                    systemDate = DateTime.MinValue;
                                    try
                                    {
                                        systemDate = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                        // Clearing the message on success lets the check below put
                                        // in a note naming the alternate value that was used.
                                        sWarningOrError = String.Empty;
                                    }
                                    catch (Exception exp)
                                    {
                                        systemDate = DateTime.MinValue;
                                        sWarningOrError = "Import error while assigning folder created on from the alternate value." + exp.Message + "\nAlternate value:\t" + _mappingSettings.MetadataSettings.AlternateFolderCreatedDate + "\nResolution: Creating folder with Path source or default system date.";
                                    }
                                    if (string.IsNullOrEmpty(sWarningOrError))
                                    {
                                        sWarningOrError = "Alternate folder Created On '" + _mappingSettings.MetadataSettings.AlternateFolderCreatedDate + "' is given.";
                                        isWarning = true;
                                    }
                                }
                                else
                                {
                                    // Without an alternate, systemDate is left as the switch set
                                    // it. For example, it keeps the starting current time after a
                                    // failed property read, or MinValue after a failed parse,
                                    // while the note reports today's short date.
                                    isWarning = true;
                                    sWarningOrError = "Alternate folder Created On '" + DateTime.Now.ToShortDateString() + "' is given.";
                                }
                            }
                            // The final message goes either to Warning or, prefixed through
                            // AppendActionString with the created-on name, to ErrorMessage,
                            // depending on isWarning.
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                if (isWarning)
                                {
                                    folderSystemDateMetadata.Warning = sWarningOrError;
                                }
                                else
                                {
                                    folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERCREATEDON, sWarningOrError);
                                }
                            }
                        }
                        #endregion
                    }
                    else
                        folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERCREATEDON, sWarningOrError);
                }
            }
            catch (Exception exc)
            {
                // An exception escaping the steps above, for example from ToString on a null value
                // in the metadata dictionary, is only logged under Import_Folder_CreateTime. The
                // result then carries whatever systemDate held at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Folder_CreateTime", exc.Message);
            }
            // Both values are assigned after the try block, so they are set on every path that
            // reaches the return.
            folderSystemDateMetadata.FieldValue = systemDate;
            folderSystemDateMetadata.SecondaryValue = universalSystemDate;
            return folderSystemDateMetadata;

        }

        /// <summary>
        /// Assigns Folder Modified date based on  the metadata settings in the metadata container. 
        /// </summary>
        /// <param name="metadata">Metadata Parameters</param>
        FolderSystemDateMetadata AssignFolderModifiedDate(Dictionary<string, object> metadata, ListDetails olist, RemoteFolder folderDetails, string absoluteSourcePath)
        {
            // isWarning starts false here, and the fallback sets it true when the alternate
            // succeeds or none is configured, so ErrorMessage is used only when a configured
            // alternate date fails to parse.
            bool isWarning = false;
            string sWarningOrError = String.Empty;
            // As in the created-date method, this starting current time is FieldValue whenever no
            // branch below overwrites it, including when the settings are null or the import flag
            // is off.
            DateTime systemDate = DateTime.Now;
            DateTime universalSystemDate = DateTime.MinValue;
            FolderSystemDateMetadata folderSystemDateMetadata = null;
            Dictionary<string, object> metaDataInfo = null;
            string path = string.Empty;

            try
            {
                folderSystemDateMetadata = new FolderSystemDateMetadata();
                metaDataInfo = metadata;
                path = absoluteSourcePath;
                folderSystemDateMetadata.MetadataName = Constants.FOLDERMODIFIEDON;
                if (_mappingSettings != null)
                {
                    // The service check is called with false as its second argument here; a
                    // non-empty result skips the mapping and becomes ErrorMessage.
                    sWarningOrError = CheckServiceStatusForSystemDate(false, false);
                    if (String.IsNullOrEmpty(sWarningOrError))
                    {
                        #region If Folder Modified on have a mappping
                        if (_mappingSettings.MetadataSettings.ImportFolderModifiedDate)
                        {
                            DateTime sysDate;
                            string modifiedDate = String.Empty;

                            // Unlike the created-date switch, this one also handles UseFunction;
                            // option values not listed leave the current time with no message.
                            SystemDateUpdateOptions sysdateUpdateOption = _mappingSettings.MetadataSettings.FolderModifiedDateOptions;

                            #region Folder Modified on have a  URL Value Mapping
                            switch (sysdateUpdateOption)
                            {
                                case SystemDateUpdateOptions.None:
                                    systemDate = DateTime.MinValue;
                                    break;
                                case SystemDateUpdateOptions.FileSystem:
                                case SystemDateUpdateOptions.CustomProperty:
                                    #region Get Folder Modified on from Path's Source Property
                                    sysDate = DateTime.MinValue;
                                    if (_taskType != Constants.ORPHANAGEREPORT)
                                    {

                                        try
                                        {
                                            // Any fetch or parse exception is replaced by a fixed
                                            // default message rather than the exception text, so
                                            // only that fixed text reaches the log.
                                            sysDate = DateTime.Parse(FetchFolderProperties(_mappingSettings.MetadataSettings.FolderModifiedDate, path, out sWarningOrError), System.Globalization.CultureInfo.CurrentCulture);
                                        }
                                        catch (Exception)
                                        {
                                            sWarningOrError = Constants.DEFAULTMODIFIEDFOLDERCREATEMESSAGE;
                                        }

                                    }
                                    else
                                        sWarningOrError = Constants.DEFAULTMODIFIEDFOLDERCREATEMESSAGE;

                                    // The parsed date and its UTC form are kept only when no
                                    // message was produced; otherwise systemDate keeps its
                                    // starting current time unless the fallback changes it.
                                    if (sWarningOrError == String.Empty)
                                    {
                                        systemDate = sysDate;
                                        universalSystemDate = sysDate.ToUniversalTime();
                                    }
                                    break;
                                #endregion Get Folder Modified on from Path's Source Property
                                case SystemDateUpdateOptions.MetadataFileColumn:
                                    #region Get Folder Modified on from metadata container
                                    // The column rules match the created-date case: the key is
                                    // lowercased, an empty dictionary leaves MinValue with no
                                    // message, and a missing column parses the current time's text
                                    // but keeps a message.
                                    systemDate = DateTime.MinValue;
                                    if (metaDataInfo != null && metaDataInfo.Count > 0)
                                    {
                                        if (metaDataInfo.ContainsKey(_mappingSettings.MetadataSettings.FolderModifiedDate.ToLower()))
                                            modifiedDate = metaDataInfo[_mappingSettings.MetadataSettings.FolderModifiedDate.ToLower()].ToString();
                                        else
                                        {
                                            modifiedDate = DateTime.Now.ToString();
                                            sWarningOrError = Constants.COLUMNCOULDNOTBEFOUND + _mappingSettings.MetadataSettings.FolderModifiedDate + Constants.SYSTEMDATEIMPORTWARNING;
                                        }

                                        // The date and time formats are joined the same way as for
                                        // the created date: both empty means culture Parse, and
                                        // anything else means ParseExact with the trimmed,
                                        // invariant-culture pattern.
                                        string format = _dateFormat + " " + _timeFormat;
                                        if (!string.IsNullOrEmpty(modifiedDate.Trim()))
                                        {
                                            #region Convert String to DateTime
                                            try
                                            {
                                                if (format.Trim() == "")
                                                {
                                                    systemDate = DateTime.Parse(modifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                                }
                                                else
                                                {
                                                    systemDate = DateTime.ParseExact(modifiedDate, format.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                sWarningOrError = "Import error while dealing folder modified on from the given source." + exc.Message + "\nMapping folder property:\t" + _mappingSettings.MetadataSettings.FolderModifiedDate + "\nMapped Extended Attribute Value:\t" + modifiedDate + "\nResolution: Creating folder with Path source or default system date.";
                                                systemDate = DateTime.MinValue;
                                            }
                                            #endregion Convert String to DateTime
                                        }
                                        else
                                            sWarningOrError = "Source metadata column is empty. Resolution: Creating folder with Path source or default system date.";
                                    }
                                    break;
                                #endregion Get Folder Modified on from metadata container
                                case SystemDateUpdateOptions.UseSpecifiedValue:
                                    #region If Folder Modified Date mapped to Static Value
                                    // No reset precedes this parse, but the catch sets MinValue,
                                    // so the outcome matches the created-date static case: the
                                    // parsed setting, or MinValue with a message.
                                    try
                                    {
                                        systemDate = DateTime.Parse(_mappingSettings.MetadataSettings.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception exp)
                                    {
                                        systemDate = DateTime.MinValue;
                                        sWarningOrError = "Import error while dealing folder modified on from the given source." + exp.Message + "\nMapping folder property:\t" + _mappingSettings.MetadataSettings.FolderModifiedDate + "\nResolution: Creating folder with default system date.";
                                    }
                                    break;
                                #endregion If Folder Modified Date mapped to Static Value 
                                case SystemDateUpdateOptions.UseFunction:
                                    #region Evaluate URL Expression
                                    string computedValue = string.Empty;
                                    // Evaluate computes the text from the mapped expression, the
                                    // metadata dictionary and the source path. Its out message is
                                    // kept even if the text then parses, so a message from
                                    // Evaluate still starts the fallback, and a configured
                                    // alternate then replaces the parsed date.
                                    computedValue = Evaluate(_mappingSettings.MetadataSettings.FolderModifiedDate, metaDataInfo, path, out sWarningOrError);
                                    try
                                    {
                                        systemDate = DateTime.Parse(computedValue, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    catch (Exception exc)
                                    {
                                        // A parse failure overwrites any message from Evaluate
                                        // with the exception text and leaves MinValue.
                                        systemDate = DateTime.MinValue;
                                        sWarningOrError = "Import error while dealing folder modify date from the given source." + exc.Message + "\nMapping folder property:\t" + _mappingSettings.MetadataSettings.FolderModifiedDate + "\nResolution: Creating folder with Path source or default date.";
                                    }
                                    #endregion Evaluate URL Expression
                                    break;
                            }
                            #endregion Folder Modified on have a  URL Value Mapping
                            // The fallback mirrors the created-date one but reads
                            // AlternateFolderModifiedDate; a message is logged before the
                            // alternate is tried.
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Mapping_Warning", sWarningOrError);
                                if (!String.IsNullOrEmpty(_mappingSettings.MetadataSettings.AlternateFolderModifiedDate))
                                {
                                    // Clearing systemDate first means a failing alternate returns
                                    // MinValue; with isWarning still false, its message is then
                                    // stored as ErrorMessage.
                                    systemDate = DateTime.MinValue;
                                    try
                                    {
                                        systemDate = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                        sWarningOrError = String.Empty;
                                    }
                                    catch (Exception exp)
                                    {
                                        systemDate = DateTime.MinValue;
                                        sWarningOrError = "Import error while assigning folder modified on from the alternate value." + exp.Message + "\nAlternate Value:\t" + _mappingSettings.MetadataSettings.AlternateFolderModifiedDate + "\nResolution: Creating folder with Path source or default system date.";
                                    }
                                    if (string.IsNullOrEmpty(sWarningOrError))
                                    {
                                        sWarningOrError = "Alternate folder Modified On '" + _mappingSettings.MetadataSettings.AlternateFolderModifiedDate + "' is given.";
                                        isWarning = true;
                                    }
                                }
                                else
                                {
                                    // With no alternate configured, systemDate keeps whatever the
                                    // switch set, and the note reports today's short date as a
                                    // warning.
                                    isWarning = true;
                                    sWarningOrError = "Alternate folder Modified On '" + DateTime.Now.ToShortDateString() + "' is given.";
                                }

                            }
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                if (isWarning)
                                {
                                    folderSystemDateMetadata.Warning = sWarningOrError;
                                }
                                else
                                {
                                    folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERMODIFIEDON, sWarningOrError);
                                }
                            }
                        }
                        #endregion If Folder Modified on have a mappping
                    }
                    else
                    {
                        folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERMODIFIEDON, sWarningOrError);
                    }

                }
            }
            catch (Exception exc)
            {
                // Exceptions escaping the steps above are only logged under
                // Import_Folder_ModifiedTime, and the result still gets the current systemDate and
                // universalSystemDate.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Folder_ModifiedTime", exc.Message);
            }

            folderSystemDateMetadata.FieldValue = systemDate;
            folderSystemDateMetadata.SecondaryValue = universalSystemDate;
            return folderSystemDateMetadata;
        }

        /// <summary>
        /// Assigns Folder Created by system user based on  the metadata settings in the metadata container.
        /// </summary>
        /// <param name="metadata">Metadata Parameters</param>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "No Explanation")]
        FolderSystemDateMetadata AssignFolderCreatedBy(Dictionary<string, object> metadata, ListDetails listDetails, string absoluteSourcePath)
        {
            bool isWarning = false;
            string sWarningOrError = String.Empty;
            string createdBy = string.Empty;
            // The user ID starts as the not-found marker, so any path that never resolves a login
            // is treated as unresolved and goes through both fallbacks below. This includes the
            // None option and an empty metadata dictionary.
            string systemUserID = GlobalConstants.SYSTEMUSERNOTFOUND;
            // Each user lookup fills the identity through ref, and it is returned as
            // SecondaryValue next to the ID.
            string systemUserIdentity = string.Empty;
            FolderSystemDateMetadata folderSystemDateMetadata = null;
            Dictionary<string, object> metaDataInfo = null;
            ListDetails list = null;
            string path = string.Empty;


            try
            {
                folderSystemDateMetadata = new FolderSystemDateMetadata();
                folderSystemDateMetadata.MetadataName = Constants.FOLDERCREATEDBY;
                metaDataInfo = metadata;
                list = listDetails;
                path = absoluteSourcePath;
                if (_mappingSettings != null)
                {
                    // A non-empty result from the user service check skips every lookup and
                    // becomes ErrorMessage, so FieldValue stays the not-found marker.
                    sWarningOrError = CheckServiceStatusForSystemUser(false, true);
                    if (String.IsNullOrEmpty(sWarningOrError))
                    {
                        #region If Folder Created by have a mappping
                        if (_mappingSettings.MetadataSettings.ImportFolderCreatedBy)
                        {
                            string computedValue = string.Empty;
                            #region Folder Created by have a  URL Value Mapping
                            // Each option produces a login text and, where one is available,
                            // resolves it through the list's site with a ByUserLogin query; the ID
                            // returned is compared against the SYSTEMUSERNOTFOUND and NOTSPECIFIED
                            // markers afterwards.
                            switch (_mappingSettings.MetadataSettings.FolderCreatedByOptions)
                            {
                                case SystemUserUpdateOptions.None:
                                    createdBy = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.UseSpecifiedValue:
                                    createdBy = _mappingSettings.MetadataSettings.FolderCreatedBy;
                                    systemUserID = list.GetSiteDetails().GetSystemUserID(createdBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    break;
                                case SystemUserUpdateOptions.UseFunction:
                                    // The lookup runs even when Evaluate reports a problem; that
                                    // message then bypasses the marker messages below but is still
                                    // logged.
                                    createdBy = Evaluate(_mappingSettings.MetadataSettings.FolderCreatedBy, metaDataInfo, path, out sWarningOrError);
                                    systemUserID = list.GetSiteDetails().GetSystemUserID(createdBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    break;
                                case SystemUserUpdateOptions.MetadataFileColumn:
                                    #region Get Folder Created by from metadata container
                                    if (metaDataInfo != null && metaDataInfo.Count > 0)
                                    {
                                        // The key is the mapped column name lowercased. A missing
                                        // column gives a message and leaves the ID unresolved,
                                        // while a null or empty dictionary gives no message at
                                        // all.
                                        if (metaDataInfo.ContainsKey(_mappingSettings.MetadataSettings.FolderCreatedBy.ToLower()))
                                        {
                                            createdBy = metaDataInfo[_mappingSettings.MetadataSettings.FolderCreatedBy.ToLower()].ToString();
                                            systemUserID = list.GetSiteDetails().GetSystemUserID(createdBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                        }
                                        else
                                            sWarningOrError = Constants.COLUMNCOULDNOTBEFOUND + " " + _mappingSettings.MetadataSettings.FolderCreatedBy + Constants.DEFAULTCREATELOGINNAME;
                                    }
                                    break;
                                #endregion Get Folder Created by from metadata container
                                case SystemUserUpdateOptions.CustomProperty:
                                case SystemUserUpdateOptions.SummaryProperty:
                                    // Property values are read only outside orphanage report
                                    // tasks, and they are resolved only when the read gave no
                                    // message and a non-empty login.
                                    if (_taskType != Constants.ORPHANAGEREPORT)
                                        createdBy = FetchFolderProperties(_mappingSettings.MetadataSettings.FolderCreatedBy, path, out sWarningOrError);
                                    else
                                        sWarningOrError = Constants.CREATELOGINNAMEUNAVAILABLEINEVENTMAPPING;
                                    if (string.IsNullOrEmpty(sWarningOrError))
                                    {
                                        if (!string.IsNullOrEmpty(createdBy))
                                            systemUserID = list.GetSiteDetails().GetSystemUserID(createdBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    }
                                    break;
                            }
                            #endregion Folder Created by have a  URL Value Mapping
                            // When no earlier message exists, either marker is turned into a
                            // message naming the login; for example, the None option gives the
                            // not-found text with an empty name. Any message is logged under
                            // Folder_Created_By.
                            if (String.IsNullOrEmpty(sWarningOrError))
                            {
                                if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND)
                                    sWarningOrError = Constants.SYSTEMUSERINMAPPINGNOTFOUND + createdBy + Constants.USERINFOLIST;
                                else if (systemUserID == GlobalConstants.NOTSPECIFIED)
                                    sWarningOrError = Constants.SYSUSERNOTASSOCIATEDINMAPPING + createdBy + Constants.SYSTEMUSERINMAPPINGUSERINFOLISTNOTAVAILABLE;

                                if (!string.IsNullOrEmpty(sWarningOrError))
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Folder_Created_By", sWarningOrError);
                            }
                            else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Folder_Created_By", sWarningOrError);
                            // First fallback: SharePointDefault only records a note naming the
                            // task's _userName and leaves the ID unresolved, so the mapping lookup
                            // below still runs; any other type resolves the configured alternate
                            // login.
                            if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND || systemUserID == GlobalConstants.NOTSPECIFIED)
                            {
                                if (_mappingSettings.MetadataSettings.AlternateFolderCreatedByType == AlternatevlaueType.SharePointDefault)
                                {
                                    sWarningOrError = Constants.ALTERNATEVALUE + _userName + Constants.COLUMNUSED;
                                    isWarning = true;
                                }
                                else
                                {
                                    systemUserID = GetAlternateSystemUserID(list, _mappingSettings.MetadataSettings.AlternateFolderCreatedBy, ref systemUserIdentity);
                                    // computedValue takes the alternate note even when this lookup
                                    // also fails; only a successful lookup marks the outcome as a
                                    // warning.
                                    computedValue = Constants.ALTERNATEVALUE + _mappingSettings.MetadataSettings.AlternateFolderCreatedBy + Constants.COLUMNUSED;
                                    if (systemUserID != GlobalConstants.SYSTEMUSERNOTFOUND && systemUserID != GlobalConstants.NOTSPECIFIED)
                                        isWarning = true;
                                }
                            }
                            // Second fallback, reached while the ID is still a marker:
                            // GetSystemUserIDFromMapping gets the original login and this field's
                            // name. Its out message replaces computedValue, so an empty message
                            // leaves the earlier note, such as the SharePointDefault one, in
                            // sWarningOrError.
                            if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND || systemUserID == GlobalConstants.NOTSPECIFIED)
                            {
                                string errorMessage = "";
                                systemUserID = GetSystemUserIDFromMapping(list, out errorMessage, createdBy, Constants.FOLDERCREATEDBY, ref systemUserIdentity);
                                computedValue = errorMessage;
                                if (systemUserID != GlobalConstants.SYSTEMUSERNOTFOUND && systemUserID != GlobalConstants.NOTSPECIFIED)
                                    isWarning = true;
                            }
                            // A non-empty computedValue takes precedence over anything already in
                            // sWarningOrError, such as the logged marker message.
                            if (!string.IsNullOrEmpty(computedValue))
                            {
                                sWarningOrError = computedValue;
                            }
                            // isWarning is true only if a fallback resolved the user or the
                            // SharePointDefault note was made; otherwise the message is prefixed
                            // through AppendActionString and stored as ErrorMessage.
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                if (isWarning)
                                {
                                    folderSystemDateMetadata.Warning = sWarningOrError;
                                }
                                else
                                {
                                    folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERCREATEDONLYID, sWarningOrError);
                                }
                            }
                        }
                        #endregion

                    }
                    else
                        folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERCREATEDONLYID, sWarningOrError);
                }
            }
            catch (Exception exc)
            {
                // An exception escaping the steps above is only logged under
                // Import_Folder_CreatedBy, and the result keeps whatever ID and identity were set
                // before it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Folder_CreatedBy", exc.Message);
            }

            // FieldValue holds the user ID text, a marker when nothing resolved, and
            // SecondaryValue holds the identity, so this result type carries users as well as
            // dates.
            folderSystemDateMetadata.FieldValue = systemUserID;
            folderSystemDateMetadata.SecondaryValue = systemUserIdentity;
            return folderSystemDateMetadata;

        }

        /// <summary>
        /// Assigns Folder Modified by system user based on  the metadata settings in the metadata container.
        /// </summary>
        /// <param name="metadata">Metadata Parameters</param>
        FolderSystemDateMetadata AssignFolderModifiedBy(Dictionary<string, object> metadata, RemoteFolder folderDetails, string absoluteSourcePath)
        {
            bool isWarning = false;
            string sWarningOrError = String.Empty;
            string modifiedBy = string.Empty;
            string systemUserID = GlobalConstants.SYSTEMUSERNOTFOUND;
            string systemUserIdentity = string.Empty;
            FolderSystemDateMetadata folderSystemDateMetadata = null;
            Dictionary<string, object> metaDataInfo = null;
            ListDetails list = null;
            RemoteFolder fileDetails = null;
            string path = string.Empty;
            try
            {
                folderSystemDateMetadata = new FolderSystemDateMetadata();
                fileDetails = folderDetails;
                metaDataInfo = metadata;
                path = absoluteSourcePath;

                // The list comes from the folder object and is read before MetadataName is set; an
                // exception from this call is caught below and returns a result with no name and
                // the not-found marker.
                list = fileDetails.GetListDetails();
                folderSystemDateMetadata.MetadataName = Constants.FOLDERMODIFIEDBY;
                if (_mappingSettings != null)
                {
                    // The user service check is called with false as its second argument here, and
                    // a non-empty result becomes ErrorMessage without any lookup.
                    sWarningOrError = CheckServiceStatusForSystemUser(false, false);
                    if (String.IsNullOrEmpty(sWarningOrError))
                    {
                        #region If Folder Modified by have a mappping
                        if (_mappingSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            string computedValue = string.Empty;
                            #region Folder Modified by have a  URL Value Mapping
                            // Each option follows the creator logic, using the Modified By
                            // settings and messages, and resolves logins through the same site
                            // lookup.
                            switch (_mappingSettings.MetadataSettings.FolderModifiedByOptions)
                            {
                                case SystemUserUpdateOptions.None:
                                    modifiedBy = string.Empty;
                                    break;
                                case SystemUserUpdateOptions.UseSpecifiedValue:
                                    modifiedBy = _mappingSettings.MetadataSettings.FolderModifiedBy;
                                    systemUserID = list.GetSiteDetails().GetSystemUserID(modifiedBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    break;
                                case SystemUserUpdateOptions.UseFunction:
                                    modifiedBy = Evaluate(_mappingSettings.MetadataSettings.FolderModifiedBy, metaDataInfo, path, out sWarningOrError);
                                    systemUserID = list.GetSiteDetails().GetSystemUserID(modifiedBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    break;
                                case SystemUserUpdateOptions.MetadataFileColumn:
                                    #region Get Folder Modified by from metadata container
                                    if (metaDataInfo != null && metaDataInfo.Count > 0)
                                    {
                                        if (metaDataInfo.ContainsKey(_mappingSettings.MetadataSettings.FolderModifiedBy.ToLower()))
                                        {
                                            modifiedBy = metaDataInfo[_mappingSettings.MetadataSettings.FolderModifiedBy.ToLower()].ToString();
                                            systemUserID = list.GetSiteDetails().GetSystemUserID(modifiedBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                        }
                                        else
                                            sWarningOrError = Constants.COLUMNCOULDNOTBEFOUND + _mappingSettings.MetadataSettings.FolderModifiedBy + Constants.DEFAULTMODIFYLOGINNAME;
                                    }
                                    break;
                                #endregion Get Folder Modified by from metadata container
                                case SystemUserUpdateOptions.CustomProperty:
                                case SystemUserUpdateOptions.SummaryProperty:
                                    if (_taskType != Constants.ORPHANAGEREPORT)
                                        modifiedBy = FetchFolderProperties(_mappingSettings.MetadataSettings.FolderModifiedBy, path, out sWarningOrError);
                                    else
                                        sWarningOrError = Constants.MODIFYLOGINNAMEUNAVAILABLEINEVENTMAPPING;
                                    if (string.IsNullOrEmpty(sWarningOrError))
                                    {
                                        if (!string.IsNullOrEmpty(modifiedBy))
                                            systemUserID = list.GetSiteDetails().GetSystemUserID(modifiedBy, UserIDQueryType.ByUserLogin, ref systemUserIdentity);
                                    }
                                    break;
                            }
                            #endregion
                            // As for the creator, the markers become messages naming the login
                            // only when no earlier message exists, and any message is logged under
                            // Folder_Modified_By.
                            if (String.IsNullOrEmpty(sWarningOrError))
                            {
                                if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND)
                                    sWarningOrError = Constants.SYSTEMUSERINMAPPINGNOTFOUND + modifiedBy + Constants.USERINFOLIST;
                                else if (systemUserID == GlobalConstants.NOTSPECIFIED)
                                    sWarningOrError = Constants.SYSUSERNOTASSOCIATEDINMAPPING + modifiedBy + Constants.SYSTEMUSERINMAPPINGUSERINFOLISTNOTAVAILABLE;
                                if (!string.IsNullOrEmpty(sWarningOrError))
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Folder_Modified_By", sWarningOrError);
                            }
                            else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Folder_Modified_By", sWarningOrError);
                            if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND || systemUserID == GlobalConstants.NOTSPECIFIED)
                            {
                                // The choice between the current-user alternate and an explicit
                                // alternate login is read from the Modified By alternate type
                                // setting. The login itself comes from the Modified By alternate.
                                if (_mappingSettings.MetadataSettings.AlternateFolderModifiedByType == AlternatevlaueType.SharePointDefault)
                                {
                                    // This note uses the modified-by column text and the task's
                                    // _userName; no ID lookup happens here, so the ID stays a
                                    // marker for the mapping lookup below.
                                    sWarningOrError = Constants.ALTERNATEVALUE + _userName + Constants.MODIFIEDBYCOLUMNUSED;
                                    isWarning = true;
                                }
                                else
                                {
                                    systemUserID = GetAlternateSystemUserID(list, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy, ref systemUserIdentity);
                                    computedValue = Constants.ALTERNATEVALUE + _mappingSettings.MetadataSettings.AlternateFolderModifiedBy + Constants.MODIFIEDBYCOLUMNUSED;
                                    if (systemUserID != GlobalConstants.SYSTEMUSERNOTFOUND && systemUserID != GlobalConstants.NOTSPECIFIED)
                                        isWarning = true;
                                }
                            }
                            // This is the same second fallback as for the creator, passing the
                            // original modifier login and FOLDERMODIFIEDBY; its out message
                            // replaces computedValue even when empty.
                            if (systemUserID == GlobalConstants.SYSTEMUSERNOTFOUND || systemUserID == GlobalConstants.NOTSPECIFIED)
                            {
                                string errorMessage = "";
                                systemUserID = GetSystemUserIDFromMapping(list, out errorMessage, modifiedBy, Constants.FOLDERMODIFIEDBY, ref systemUserIdentity);
                                computedValue = errorMessage;
                                if (systemUserID != GlobalConstants.SYSTEMUSERNOTFOUND && systemUserID != GlobalConstants.NOTSPECIFIED)
                                    isWarning = true;
                            }
                            if (!string.IsNullOrEmpty(computedValue))
                            {
                                sWarningOrError = computedValue;
                            }
                            // As for the creator, a resolved fallback or the SharePointDefault
                            // note gives a Warning; otherwise the message is prefixed with
                            // FOLDERMODIFIEDONLYID and stored as ErrorMessage.
                            if (!string.IsNullOrEmpty(sWarningOrError))
                            {
                                if (isWarning)
                                {
                                    folderSystemDateMetadata.Warning = sWarningOrError;
                                }
                                else
                                {
                                    folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERMODIFIEDONLYID, sWarningOrError);
                                }
                            }
                        }
                        #endregion
                    }
                    else
                        folderSystemDateMetadata.ErrorMessage = AppendActionString(Constants.FOLDERMODIFIEDONLYID, sWarningOrError);
                }


            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.APPLICATIONNAME, "Import_Folder_ModifiedBy", exc.Message);
            }
            // The ID and identity are assigned after the try block, so a caught exception still
            // returns whatever was resolved before it.
            folderSystemDateMetadata.FieldValue = systemUserID;
            folderSystemDateMetadata.SecondaryValue = systemUserIdentity;
            return folderSystemDateMetadata;

        }

    }
}
