/*
 * Applies mapped metadata to destination SharePoint files, items and folders, then saves them and
 * records the outcome in the shared action fields (_actionResult, _actionStatus, _actionRemarks).
 * The SetMetadataValues overloads run first: they walk the cached field-to-column map, copy each
 * row value onto the target and build a text of mandatory-field problems. The UpdateMetadataValues
 * overloads and UpdateMetadataValuesForFolderItem then save the target by a path chosen from the
 * destination server version and web service access. Along the way they persist system fields and
 * re-apply permissions when migration is on. _doesItemContainsBDCField, cleared by the list item
 * setter, steers the later update path.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.IO;
using Pelvera.XPlica.Exporting.Model;

using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.Application;
using Pelvera.Windows.Application.Logging;

// Import Path Definitions
using C = Pelvera.XPlica.Exporting.Constants;
using AppConstants = Pelvera.XPlica.Exporting.ProcessManagement.ConstantsApp;
using SPConstants = Pelvera.XPlica.Exporting.ProcessManagement.ConstantsSP;
using CommonConstants = Pelvera.XPlica.Exporting.CommonConstants;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region TaskRunnerCore
    /// <summary>
    /// Represents core task runner class for the exporter service
    /// </summary>
    /// <remarks>
    /// The functionalities performed by the task runner are,
    /// 1. Retrieving file from the source list
    /// 2. Mapping attribute values from the source list
    /// 3. Checking the existence of the file in the destination list
    /// 4. Updating the file in the destination list
    /// </remarks>
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        #region UpdateMetadataValues()
        /// <summary>
        /// Update the metadata values of the specified target file that represents physical file which is already created
        /// </summary>
        /// <remarks>
        /// Check out the specified file if the destination is SharePoint 2010 or earlier and perform check in after updation was successfull
        /// </remarks>
        private bool UpdateMetadataValues(SPFile file, out string fileVersion, out string fileSize)
        {
            // Stays true on every path through the try block; only the outer catch sets it to
            // false, and the finally block branches on it to choose check-in or undo.
            bool isUpdationSuccess = true;
            string status = string.Empty;
            bool isCheckedOut = false;

            // The out values are preset so a failed update still hands the caller defined strings.
            fileVersion = C.ZeroVersion;
            fileSize = C.ZeroVersion;

            try
            {
                #region Updating the metadata of an already existing file by checking out the file and check in after updation
                // A failed checkout is only logged by the catch below, and the update is still
                // attempted; isCheckedOut then stays false, so neither check-in nor undo is
                // attempted later.
                try
                {
                    // Explicit checkout applies only to MOSS-family destinations whose major
                    // version is at or below the MOSS2010 value; newer servers go straight to
                    // Update.
                    if (_destinationList.IsMOSSSharePointVersion && _destinationList.ParentWeb.Version.MajorComponent <= (int)SPVersionFamily.MOSS2010)
                    {
                        (file as SPObject).ResetStatus();

                        // A file already checked out in any view is not checked out again, which
                        // leaves isCheckedOut false, so this method will not check it in or undo
                        // it later.
                        if (!file.IsCheckedOutInAnyView)
                        {
                            isCheckedOut = this.CheckOut(file);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonConstants.MethodUpdateMetadataValue, ConstantsApp.CnstLogCategoryFunctionMessage, new object[] { AppConstants.FILECHECKOUTFAILED, ex.Message });
                }

                // Update reports a failure by throwing (caught below, which returns false). Version and
                // size are read after it, so they reflect the state the server returns once the update is applied.
                file.Update();

                // The return on the success path still runs the finally block, so check-in happens
                // after these values are read.
                fileVersion = file.Version.ToString();
                fileSize = file.Size.ToString();

                return isUpdationSuccess;
            }
            catch (Exception ex)
            {
                // The message is kept so the finally block can store it in _actionRemarks.
                status = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonConstants.MethodUpdateMetadataValue, ConstantsApp.CnstLogCategoryMessage, ex.Message);
                isUpdationSuccess = false;
            }
            finally
            {
                #region Undo check out in case of failure or check in in case of success
                // On failure, any checkout taken by this method is undone so the file is not left
                // locked, and the action is marked as an error with result C.ValueMinus800.
                if (!isUpdationSuccess)
                {
                    try
                    {
                        if (isCheckedOut)
                        {
                            // Undo failures are only logged, so they never hide the original
                            // update error already held in status.
                            this.UndoCheckOut(file);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonConstants.MethodUndoFile, ConstantsApp.CnstLogCategoryFunctionMessage, new object[] { AppConstants.FILEUNDOCHECKOUTFAILED, ex.Message });
                    }

                    // Failure replaces _actionRemarks with this update's message instead of
                    // appending to it.
                    _actionResult = C.ValueMinus800;
                    _actionStatus = AppConstants.ActionStatusError;
                    _actionRemarks = status;
                }
                else
                {
                    // On success, the checkout taken here is checked in; a check-in failure is
                    // logged but the method still reports success and status Completed.
                    try
                    {
                        if (isCheckedOut)
                        {
                            this.CheckIn(file);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonConstants.MethodUndoFile, ConstantsApp.CnstLogCategoryFunctionMessage, new object[] { AppConstants.FILECHECKINFAILED, ex.Message });
                    }

                    _actionRemarks = C.EmptyString;
                    _actionStatus = AppConstants.ActionStatusCompleted;
                }
                #endregion
            }
            #endregion

            // Reached only after the outer catch, so this returns false.
            return isUpdationSuccess;
        }
        #endregion

        #region UpdateMetadataValues()

        /// <summary>
        /// Update the metadata values of the specified target item that represents a file which doesn't exist as physical file
        /// </summary>
        /// <remarks>
        /// For SharePoint 2010 and higher, the system field values are persisted along with the update.
        /// For earlier versions with web service access, the item is updated through the web service when it belongs to a document set or contains BDC fields.
        /// Permissions are re-applied for the latest version when permission migration is enabled.
        /// </remarks>
        private bool UpdateMetadataValues(SPListItem item, SPListItem sourceItem, string absoluteSourceFilePath, bool hasUnique, bool isCreatedByXPlica, out string fileVersion, out string fileSize, out string message)
        {
            // Only item.Update results and exceptions change this; web service updater calls and
            // PersistSystemData results do not.
            bool isUpdationSuccess = true;
            string status = string.Empty;
            fileVersion = C.ZeroVersion;
            fileSize = C.ZeroString;
            message = string.Empty;
            try
            {
                // Action fields are stamped first so that an error recorded in the finally block
                // carries this action's name and time.
                _actionTime = DateTime.Now;
                _actionName = ConstantsApp.ActionNameSetMetaValue;
                _actionDestination = item.FilePhysicalPath.WebUrl;
                // Versions at or above MOSS2010 are saved through the object model; older servers
                // use the web service branch when it is reachable, otherwise a plain Update.
                if (_destinationList.ParentWeb.Version.MajorComponent >= (int)SPVersionFamily.MOSS2010)
                {
                    PrepareSystemFieldsUpdateDetails(item);
                    // System fields are persisted before Update when versions must be suppressed,
                    // BDC fields were set, or any created/modified date or author import option is
                    // on; otherwise only the plain Update runs.
                    if (_versionSuppressRequired || _doesItemContainsBDCField || _columnMappingSettings.MetadataSettings.ImportFileCreatedDate || _columnMappingSettings.MetadataSettings.ImportFileModifiedDate || _columnMappingSettings.MetadataSettings.ImportFileCreatedBy || _columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                    {
                        this.PersistSystemData(item, false, false);
                        isUpdationSuccess = item.Update();
                    }
                    else
                    {
                        isUpdationSuccess = item.Update();

                    }

                    // XML form libraries on servers newer than MOSS2010 get a second
                    // PersistSystemData call after a successful Update, with both flags set to
                    // true.
                    if (isUpdationSuccess && _destinationList.RootFolderType == XPlicaListManagement15.FolderType.XMLFormLibrary
                        && _destinationList.ParentWeb.Version.MajorComponent > (int)SPVersionFamily.MOSS2010)
                    {
                        this.PersistSystemData(item, true, true);
                    }
                }
                else if (IsRomWSAccessible)
                {
                    // Document set members are written only through the batch definition and the
                    // 64-bit updater; item.Update is not called, so isUpdationSuccess keeps its
                    // initial true.
                    if (item.IsCreatedFromDocumentSet())
                    {
                        #region Update Document Set File Properties
                        // The batch definition is attached to the item before the updater sends
                        // it, so this order must be kept.
                        item.UpdateCustomListItem(ConstantsSP.BatchUpdateDefinition);

                        _x64updater.UpdateListItem(item, _versionSuppressRequired);
                        #endregion
                    }
                    else if (_doesItemContainsBDCField)
                    {
                        #region If item has BDC Field Mappings, then
                        // This branch is reached only when the document set test above returned
                        // false, so the value here is true unless that test changes between calls.
                        bool hasLibrarySystemFieldMapped = !item.IsCreatedFromDocumentSet();
                        isUpdationSuccess = item.Update();
                        if (hasLibrarySystemFieldMapped)
                        {
                            (item as SPObject).ResetStatus();
                        }
                        item.UpdateCustomListItem(ConstantsSP.BatchUpdateDefinition);
                        // After the object model Update, BDC values are sent again by the updater
                        // with version suppression forced to true.
                        _x64updater.UpdateListItem(item, true);
                        #endregion
                    }
                    else
                    {
                        isUpdationSuccess = item.Update();
                    }

                    //Resetting of status in SPObject in required
                    (item as SPObject).ResetStatus();

                    // Form and document libraries get one more batch update after success,
                    // whichever branch ran above.
                    if (isUpdationSuccess && (_destinationList.RootFolderType == XPlicaListManagement15.FolderType.XMLFormLibrary || _destinationList.RootFolderType == XPlicaListManagement15.FolderType.DocLib))
                    {
                        item.UpdateCustomListItem(ConstantsSP.BatchUpdateDefinition);
                        _x64updater.UpdateListItem(item, true);
                    }
                    // Taken after the web service updates so it reflects the version they
                    // produced.
                    fileVersion = item.Version.ToString();

                    #region Persist the system fields
                    // A system-field persist failure only adds
                    // CommonConstants.ErrorSetSystemFieldValue to the remarks; the method can
                    // still return true.
                    if (isUpdationSuccess && !PersistSystemData(item, false, false))
                    {
                        _actionRemarks = AppendActionString(_actionRemarks, CommonConstants.ErrorSetSystemFieldValue);
                    }
                    #endregion

                }
                else
                {
                    isUpdationSuccess = item.Update();

                }
                // Runs for every server version before the URL and version are read again.
                item.ResetStatus();

                // Read again after the save so the recorded destination matches the item as
                // stored.
                _actionDestination = item.FilePhysicalPath.WebUrl;

                // Break permissions if source item is same version and permissions are active
                if (isUpdationSuccess && _isLatestVersion && item != null && _taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && _sourceList.ParentWeb.Version.MajorComponent > 0)
                {
                    // Because the right-hand operand stands alone, this test holds whenever
                    // optionType is List or Both, whatever isWebLevelMigration is.
                    if ((isWebLevelMigration && (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both)) || ((_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List) || (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both)))
                    {
                        BreakRoleInheritance(item, absoluteSourceFilePath, hasUnique, sourceItem);
                    }
                }

                // Read once more because permission changes may alter the item before its version
                // is reported.
                fileVersion = item.Version.ToString();

                return isUpdationSuccess;
            }
            catch (Exception ex)
            {
                // Exceptions are not logged here; the message reaches the caller only through
                // _actionRemarks.
                status = ex.Message;
                isUpdationSuccess = false;
            }
            finally
            {
                // Only failure touches the shared status: the message is appended to existing
                // remarks, and a success leaves _actionStatus and _actionRemarks as they were.
                if (!isUpdationSuccess)
                {
                    _actionResult = C.ValueMinus800;
                    _actionStatus = AppConstants.ActionStatusError;
                    _actionRemarks = AppendActionString(_actionRemarks, status);
                }
            }

            return isUpdationSuccess;
        }
        #endregion

        #region UpdateMetadataValuesForFolderItem()
        /// <summary>
        /// Update the metadata values of the specified target item that represents a folder
        /// </summary>
        /// <remarks>
        /// Case 1: When the destination sharepoint version is SharePoint 2007 and web service access is available, set the values by using web service
        /// Case 2: Otherwise, update the destination item normally
        /// </remarks>
        private bool UpdateMetadataValuesForFolderItem(SPListItem item, SPListItem sourceItem, string sourceUrl, bool hasUnique, out string fileVersion, out string fileSize)
        {
            // Returns the item Update result, or false when any step throws; the finally block
            // then sets Completed or error status from it.
            bool isUpdationSuccess = true;
            string status = string.Empty;
            fileVersion = C.ZeroVersion;
            fileSize = "";
            try
            {
                _actionTime = DateTime.Now;
                _actionName = ConstantsApp.ActionNameSetMetaValue;
                _actionDestination = item.WebUrl;

                // The web service path is limited to MOSS2007 destinations; every other version,
                // and MOSS2007 without web service access, saves by plain Update.
                if (this.IsRomWSAccessible && this._destinationList.ParentWeb.Version.Family == SharePoint.Remoting.SPVersionFamily.MOSS2007)
                {
                    // The leaf name is set from _fileName before any save so each branch below
                    // writes the folder name.
                    item.SetProperty(ConstantsSP.StrLeaf, _fileName);
                    if (item.IsCreatedFromDocumentSet())
                    {
                        // Document set folders are updated by ID through the updater only, so
                        // isUpdationSuccess stays true for them.
                        _x64updater.UpdateListItemByID(item, _versionSuppressRequired);
                    }
                    else if (_doesItemContainsBDCField)
                    {
                        isUpdationSuccess = item.Update();
                        _x64updater.UpdateListItemByID(item, _versionSuppressRequired);
                    }
                    else
                    {
                        // Ordinary folders attach the leaf-name batch update before the object
                        // model Update sends it.
                        item.UpdateCustomListItem(ConstantsSP.StrLeaf);
                        isUpdationSuccess = item.Update();
                    }
                }
                else
                {
                    isUpdationSuccess = item.Update();
                }

                // Persist the system field values
                PersistSystemData(item, false, false);

                // fileSize keeps its empty initial value; only the version is reported for
                // folders.
                fileVersion = item.Version.ToString();

                #region Break role inheritance if the folder has unique role assignments
                // Break permissions if source folder is same version and permissions are active
                if (_isLatestVersion && item != null && _taskSettings.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && _sourceList.ParentWeb.Version.MajorComponent > 0)
                {
                    if ((isWebLevelMigration && (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both)) || ((_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List) || (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both)))
                    {
                        BreakRoleInheritance(item, sourceUrl, hasUnique, sourceItem);
                    }
                }
                #endregion

                return isUpdationSuccess;
            }
            catch (Exception ex)
            {
                status = ex.Message;
                isUpdationSuccess = false;
            }
            finally
            {
                // Failure replaces the remarks with the exception message; success clears them and
                // marks the action Completed.
                if (!isUpdationSuccess)
                {
                    _actionResult = C.ValueMinus800;
                    _actionStatus = AppConstants.ActionStatusError;
                    _actionRemarks = status;
                }
                else
                {
                    _actionRemarks = C.EmptyString;
                    _actionStatus = AppConstants.ActionStatusCompleted;
                }
            }

            return isUpdationSuccess;
        }
        #endregion

        #region SetMetadataValues()
        /// <summary>
        /// Sets the metadata values from the specified data row
        /// </summary>
        /// <returns>returns whether the task is success or not</returns>
        private string SetMetadataValues(SPFile file, DataRow metadataRow, out bool mandatoryFieldValueError)
        {
            // Collects the text of mandatory-field failures across all fields; an empty builder
            // means every required value was set.
            StringBuilder mandatoryCheckBuilder = new StringBuilder();
            mandatoryFieldValueError = false;
            try
            {
                // Dates are treated as local while row values are assigned; the finally block
                // restores Utc even when the method returns early or throws.
                _destinationList.UtcDateTimeKind = DateTimeKind.Local;

                // Each mapped destination field is paired in the cache with the source column that
                // feeds it.
                foreach (SPField loopField in _listCache.CopyExternalAssociatedFields.Keys)
                {
                    // A failure on one field is logged and the loop goes on, so that field adds
                    // nothing to the mandatory check.
                    try
                    {
                        // Skip the ID values handled by the XPlica Exporter System
                        if (loopField == null || string.Compare("ID", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FileSystemObjectType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FSObjType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ows_FSObjType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ContentType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ContentTypeId", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)

                            continue;

                        string loopFieldValue = string.Empty;
                        string loopFieldText = string.Empty;

                        string permissionText = string.Empty;

                        // A DBNull cell turns into an empty string here, which the mandatory check
                        // then sees as a missing value.
                        loopFieldValue = metadataRow[_listCache.CopyExternalAssociatedFields[loopField]].ToString();
                        #region Repair Process

                        // User and group typed fields are rewritten by FetchRepairedUserValue,
                        // which may also place notes about the user in permissionText.
                        if (ConstantsSP.UserTypes.Contains(loopField.TypeAsString, StringComparer.InvariantCultureIgnoreCase))
                        {
                            loopFieldValue = FetchRepairedUserValue(loopFieldValue, loopField, ref permissionText);
                        }

                        #endregion

                        // Values are applied with AssignMetadataFrom.LookUp; the returned text is
                        // any message from the setter, and loopFieldText receives the display
                        // text.
                        string outputValue = SetMetadataValue(file, loopField, loopFieldValue, out loopFieldText, AssignMetadataFrom.LookUp);

                        outputValue = AppendActionString(outputValue, permissionText);

                        // Gets the raw value, display text and combined messages, and may add an
                        // entry to the builder and set mandatoryFieldValueError.
                        PerformMandantoryFieldCheck(loopField, loopFieldValue, loopFieldText, outputValue, mandatoryCheckBuilder, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESINSIDEFORLOOPOFFILE, ex1.Message);
                    }
                }

                // An empty result means no mandatory problem; otherwise the caller gets the
                // collected text.
                if (mandatoryCheckBuilder.Length == 0)
                    return string.Empty;
                else
                    return mandatoryCheckBuilder.ToString();
            }
            catch (Exception ex)
            {
                // An error outside the per-field loop is logged and the method returns an empty
                // string, which looks the same as no mandatory problem; mandatoryFieldValueError
                // keeps any value already set.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESOFFILE, ex.Message);
            }
            finally
            {
                _destinationList.UtcDateTimeKind = DateTimeKind.Utc;
            }

            return string.Empty;
        }

        /// <summary>
        /// Sets the metadata values from specified data row
        /// </summary>
        /// <returns>returns whether the task is success or not</returns>
        private string SetMetadataValues(SPListItem item, DataRow metadataRow, out bool mandatoryFieldValueError)
        {
            // Same flow as the file overload, with a shorter skip list and the BDC flag reset.
            StringBuilder mandatoryCheckBuilder = new StringBuilder();
            mandatoryFieldValueError = false;

            try
            {
                _destinationList.UtcDateTimeKind = DateTimeKind.Local;
                // Cleared before the loop; UpdateMetadataValues reads this flag afterwards to pick
                // the BDC update path for this item.
                _doesItemContainsBDCField = false;

                foreach (SPField loopField in _listCache.CopyExternalAssociatedFields.Keys)
                {
                    try
                    {
                        // Skip the ID values handled by the XPlica Exporter System
                        if (loopField == null || string.Compare("ID", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FileSystemObjectType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FSObjType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)

                            continue;

                        string loopFieldValue = metadataRow[_listCache.CopyExternalAssociatedFields[loopField]].ToString();


                        string loopFieldText = string.Empty;
                        string permissionText = string.Empty;
                        #region Repair Process

                        if (ConstantsSP.UserTypes.Contains(loopField.TypeAsString, StringComparer.InvariantCultureIgnoreCase))
                        {
                            loopFieldValue = FetchRepairedUserValue(loopFieldValue, loopField, ref permissionText);
                        }
                        #endregion

                        string outputValue = SetMetadataValue(item, loopField, loopFieldValue, out loopFieldText, AssignMetadataFrom.LookUp);

                        outputValue = AppendActionString(outputValue, permissionText);

                        PerformMandantoryFieldCheck(loopField, loopFieldValue, loopFieldText, outputValue, mandatoryCheckBuilder, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESINSIDEFORLOOPOFFILE, ex1.Message);
                    }
                }

                if (mandatoryCheckBuilder.Length == 0)
                    return string.Empty;
                else
                    return mandatoryCheckBuilder.ToString();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESOFFILE, ex.Message);
            }
            finally
            {
                // Restored in finally so later list operations are back to UTC handling whatever
                // happened in the loop.
                _destinationList.UtcDateTimeKind = DateTimeKind.Utc;
            }
            return string.Empty;
        }

        /// <summary>
        /// Sets the metadata values from the specified data row
        /// </summary>
        /// <returns>returns whether the task is success or not</returns>
        private string SetMetadataValues(SPFolder targetFolder, DataRow metadataRow, out bool mandatoryFieldValueError)
        {
            // Folder overload: like the file version, but the value is first checked with the
            // field's IsValid before it is assigned.
            StringBuilder mandatoryCheckBuilder = new StringBuilder();
            mandatoryFieldValueError = false;
            try
            {
                _destinationList.UtcDateTimeKind = DateTimeKind.Local;

                foreach (SPField loopField in _listCache.CopyExternalAssociatedFields.Keys)
                {
                    try
                    {
                        // Skip the ID values handled by the XPlica Exporter System
                        if (loopField == null || string.Compare("ID", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FileSystemObjectType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("FSObjType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ows_FSObjType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ContentType", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0

                            || string.Compare("ContentTypeId", loopField.InternalName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)

                            continue;

                        string loopFieldValue = metadataRow[_listCache.CopyExternalAssociatedFields[loopField]].ToString();

                        string loopFieldText = string.Empty;
                        string permissionText = string.Empty;
                        string breakRoleText = string.Empty;

                        #region Repair Process

                        if (ConstantsSP.UserTypes.Contains(loopField.TypeAsString, StringComparer.InvariantCultureIgnoreCase))
                        {
                            loopFieldValue = FetchRepairedUserValue(loopFieldValue, loopField, ref permissionText);
                        }
                        #endregion

                        // The IsValid result becomes the base message, and the raw value is still
                        // assigned below whatever it returns.
                        string outputValue = loopField.IsValid(loopFieldValue, ref loopFieldText, ref breakRoleText, false);

                        // This return value replaces any repair note FetchRepairedUserValue placed
                        // in permissionText, so the mandatory check sees the validation message
                        // plus the setter's message.
                        permissionText = SetMetadataValue(targetFolder, loopField, loopFieldValue, out loopFieldText, AssignMetadataFrom.LookUp);
                        outputValue = AppendActionString(outputValue, permissionText);

                        PerformMandantoryFieldCheck(loopField, loopFieldValue, loopFieldText, outputValue, mandatoryCheckBuilder, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESINSIDEFORLOOPOFFOLDER, ex1.Message);
                    }
                }

                if (mandatoryCheckBuilder.Length == 0)
                    return string.Empty;
                else
                    return mandatoryCheckBuilder.ToString();
            }
            catch (Exception ex)
            {
                // Folder failures use the folder log categories so they can be told apart from
                // file entries.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(C.MethodSetMetadataValues, AppConstants.LOGSETMETADATAVALUESOFFOLDER, ex.Message);
            }
            finally
            {
                _destinationList.UtcDateTimeKind = DateTimeKind.Utc;
            }
            return string.Empty;
        }

        /// <summary>
        /// Dispatches one field value to the typed SetMetadataValue overload for a file, folder or
        /// list item, returning the compiled display text through compiledMetadataValue.
        /// </summary>
        private void SetMetadata(Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject remoteObject, SPField field, string metadataValue, out string compiledMetadataValue)
        {
            // Stays null when the object is none of the three types or when the setter throws.
            compiledMetadataValue = null;

            // for future use
            AssignMetadataFrom assignFrom = AssignMetadataFrom.SharePoint;

            try
            {
                // For File Objects
                if (typeof(SPFile).Equals(remoteObject.GetType()))
                {
                    SPFile fileObject = null;
                    fileObject = remoteObject as SPFile;

                    SetMetadataValue(fileObject, field, metadataValue, out compiledMetadataValue, assignFrom);

                    fileObject = null;
                }
                // For Folder Objects
                else if (typeof(SPFolder).Equals(remoteObject.GetType()))
                {
                    SPFolder folderObject = null;
                    folderObject = remoteObject as SPFolder;

                    SetMetadataValue(folderObject, field, metadataValue, out compiledMetadataValue, assignFrom);

                    folderObject = null;
                }
                // For List Item objects
                else if (typeof(SPListItem).Equals(remoteObject.GetType()))
                {
                    SPListItem listItemObject = null;
                    listItemObject = remoteObject as SPListItem;

                    SetMetadataValue(listItemObject, field, metadataValue, out compiledMetadataValue, assignFrom);
                    listItemObject = null;
                }
            }
            catch (Exception ex)
            {
                // A null remoteObject makes GetType throw, and that exception ends up logged here
                // like any setter failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonConstants.MethodUpdateMetadataValue, AppConstants.LOGSETMETADATAVALUESOFSPOBJECT, ex.Message);
            }
        }
        #endregion
    }
    #endregion
}
