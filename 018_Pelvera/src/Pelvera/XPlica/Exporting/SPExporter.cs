/*
 * Decides which file versions to export and converts exported column values into the forms a
 * SharePoint target needs: people and groups, Business Data Catalog (BDC) lookups and
 * managed-metadata terms. Each conversion checks that _dataAccessManager exists and is connected
 * before calling it. It then records the result on the target through SetMetadataValue or
 * SetTaxonomyMetadataValue, and returns any failure as message text instead of throwing. Several
 * members share state that lasts longer than one call: internalWebAudiences (filled by
 * DetectGlobalAudiences), the _lobCacheSID lookup cache and the _taxonomyPendingFixes list.
 * DetectGlobalAudiences must run before ProcessMigratingPeopleAndGroupsFieldValues if that method
 * is to use the audience stage.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Pelvera.Common.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.EnumSpace;
using Pelvera.SharePoint.Remoting.Utilities;
using Pelvera.XPlica.CloudReaders;
using Pelvera.XPlica.Exporting.BdcResolveManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement14;
using LobSystemDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.LobSystemDetails;
using SecondaryBdcDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.SecondaryBdcDetails;
using SPGlobalAudience = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPGlobalAudience;
using TermDetails = Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails;

namespace Pelvera.XPlica.Exporting
{
    /// <summary>
    /// The core functionality class of XPlica exporting with SharePoint.
    /// </summary>
    public partial class SPExporter
    {
        /// <summary>
        /// Returns whether one version of a file should be exported. In SharePoint mode, a version
        /// that has not changed since the stored export timestamp is refused when the version
        /// recorded at that export is newer. Otherwise the configured ExportVersionType makes the
        /// decision, and any unknown type returns false.
        /// </summary>
        internal bool IsExportVersion(int version, System.Version versionNumber, DateTime modifiedDate)
        {

            // This check applies only in SharePoint mode. In other modes the switch below decides
            // on its own.
            if (_webConfiguredModes.Contains(Constants.SP_MODE))
            {
                // A negative or zero result means the version was modified at or before the
                // recorded export time, so it may already be present on the target.
                int result = DateTime.Compare(modifiedDate, _fileExportedtimeStamp_String_UTC_SPMode);

                if (result < 0 || result == 0)
                {

                    System.Version exportedSPVersion = null;

                    if (!string.IsNullOrEmpty(_sPVersion))
                    {
                        // The stored version string is parsed as a System.Version, so its parts
                        // compare numerically and "2.10" is greater than "2.9".
                        System.Version.TryParse(_sPVersion, out exportedSPVersion);
                    }


                    // When _sPVersion is empty or does not parse, exportedSPVersion stays null and
                    // this check is skipped.
                    if (exportedSPVersion != null && exportedSPVersion > versionNumber)
                    {
                        return false;
                    }
                }
            }

            // The AllVersions, NewVersions and LatestVersion types always accept the version here.
            // Their selection, if any, happens elsewhere.
            switch (MigrationRequestInternal.FileOptions.VersionType)
            {
                case FileOptions.ExportVersionType.AllVersions:
                    {
                        return true;
                    }
                case FileOptions.ExportVersionType.NewVersions:
                    {
                        return true;
                    }
                case FileOptions.ExportVersionType.SpecificVersions:
                    {
                        // Both range ends are converted with SPUtility.ConvertToVersion and both
                        // bounds are inclusive. With a range of 1.0 to 3.0, versions 1.0 and 3.0
                        // are both accepted.
                        return ((versionNumber >= Pelvera.SharePoint.Remoting.SPUtility.ConvertToVersion(MigrationRequestInternal.FileOptions.VersionStartRange)) && (versionNumber <= Pelvera.SharePoint.Remoting.SPUtility.ConvertToVersion(MigrationRequestInternal.FileOptions.VersionEndRange)));
                    }
                case FileOptions.ExportVersionType.LastNVersions:
                    {
                        // For LastNVersions only a negative version value is accepted, so the
                        // caller controls this case through the number it passes in.
                        return version < 0;
                    }
                case FileOptions.ExportVersionType.LastNDaysVersions:
                    {
                        // The cutoff is the current UTC time minus VersionNRange days. With N = 7,
                        // a version modified 3 days ago gives ts = 4 days and is accepted. One
                        // modified 10 days ago gives -3 days and is rejected.
                        DateTime lastNDaysDate = DateTime.UtcNow.AddDays(MigrationRequestInternal.FileOptions.VersionNRange * -1);
                        TimeSpan ts = modifiedDate.Subtract(lastNDaysDate);
                        return (ts.TotalDays >= 0);
                    }
                case FileOptions.ExportVersionType.LatestVersion:
                    {
                        return true;
                    }
                default:
                    {
                        return false;
                    }
            }
        }

        /// <summary>
        /// Exposes the audience lookup that DetectGlobalAudiences builds. Keys are lower-case
        /// audience names, and values hold each audience's details, including AudienceID.
        /// </summary>
        public Dictionary<String, SPGlobalAudience> _webAudiences
        {
            get
            {
                return internalWebAudiences;
            }
        }


        /// <summary>
        /// Rebuilds the audience lookup from _dataAccessManager.GetSPGlobalAudiences. When the
        /// manager is missing or disconnected, the existing lookup is left unchanged.
        /// </summary>
        internal void DetectGlobalAudiences()
        {
            if (_dataAccessManager != null && _dataAccessManager.IsConnected)
            {
                // The dictionary is replaced before the service call, so a failing call leaves an
                // empty or partly filled lookup rather than the previous one.
                internalWebAudiences = new Dictionary<String, SPGlobalAudience>();
                SPGlobalAudience[] spAudiences;
                try
                {
                    spAudiences = null;
                    spAudiences = _dataAccessManager.GetSPGlobalAudiences();
                    if (spAudiences != null)
                    {
                        foreach (SPGlobalAudience projectCenterWeb in spAudiences)
                        {
                            // Keys are lower-cased with the invariant culture, which makes lookups
                            // in ProcessMigratingPeopleAndGroupsFieldValues case-insensitive. If
                            // two audiences share a name, Add throws; the catch logs it and keeps
                            // the entries added up to that point.
                            internalWebAudiences.Add(projectCenterWeb.AudienceName.ToLowerInvariant(), projectCenterWeb);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // The failure is logged as a warning and never reaches the caller.
                    string migTitle = "Retrieve Global Audiences Timelines info fails @ " + _moveContext.ParentWeb.Url + Constants.XPLICA_LOG_TITLE_SUFFIX;
                    XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_GET_ADUIENCE_TIMELINE_INFORMATION_ERROR_MESSAGE, migTitle, ex.Message);
                }
            }
        }


        /// <summary>
        /// Resolves each name in a people-or-groups value through three stages in turn: SharePoint
        /// groups, the cached web audiences, then a global-audience lookup on the server. A name
        /// resolved in one stage is removed from _verifyUsers, so later stages see only the names
        /// still unresolved. The out value combines audience ids, a separator, global-audience ids,
        /// a separator and group names. The return value lists the names no stage could resolve.
        /// </summary>
        internal string ProcessMigratingPeopleAndGroupsFieldValues(string migratedFieldValue, out string globalAudienceText)
        {
            string nativeUsers = string.Empty;
            string groupUsers = string.Empty;
            string voipData = string.Empty;
            string nativeGlobalAudiences = string.Empty;
            List<String> _verifyUsers = new List<String>();
            List<String> _failedUsers = new List<String>();

            try
            {
                // A value that starts and ends with HEADER_KEY_MULTIPLE_PEOPLES is split by
                // TowerUtil.SplitMultiPersonValue. Any other value is split on semicolons. A null
                // value throws here; the catch logs it and the result is then two separators and
                // an empty return.
                if (migratedFieldValue.StartsWith(Constants.HEADER_KEY_MULTIPLE_PEOPLES) && migratedFieldValue.EndsWith(Constants.HEADER_KEY_MULTIPLE_PEOPLES))
                {
                    _verifyUsers.AddRange(TowerUtil.SplitMultiPersonValue(migratedFieldValue));
                }
                else
                {
                    _verifyUsers.AddRange((migratedFieldValue.Split(new char[] { ';' })));
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_UPLOAD_VALUES_UNRESOLVED_USERS, Resources.XPLICA_UNRESOLVED_USERS_SPLIT_STAGE, ex.Message);
            }

            string[] _migratedUsers = null;
            try
            {
                // Each stage loops over an array copy because it removes entries from _verifyUsers
                // while it iterates. Removing from the list inside a foreach over that same list
                // would throw.
                _migratedUsers = _verifyUsers.ToArray();
                foreach (string _user in _migratedUsers)
                {
                    string ssiId = Constants.XPLICA_NULL;

                    if (_user.Trim() != string.Empty)
                    {
                        string loginAccount = string.Empty;
                        // QuerySharePointGroupID returns Constants.XPLICA_NULL when the name is
                        // not a group in the parent web. Blank names are skipped and are never
                        // reported as failed.
                        ssiId = _moveContext.ParentWeb.QuerySharePointGroupID(_user.Trim(), ref loginAccount);
                        if (ssiId != Constants.XPLICA_NULL)
                        {
                            // List.Remove removes only the first matching entry, so a name
                            // repeated in the value is resolved and removed once for each time it
                            // occurs.
                            _verifyUsers.Remove(_user);
                            groupUsers += _user.Trim() + Constants.USER_GROUP_SEPARATOR;
                        }
                        else
                        {
                            // This stage does not check Contains before adding, so a repeated
                            // unresolved name is added once for each time it occurs. Later stages
                            // check before adding.
                            _failedUsers.Add(_user);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_UPLOAD_VALUES_UNRESOLVED_USERS, Resources.XPLICA_UNRESOLVED_USERS_GROUP_STAGE, ex.Message);
            }

            finally
            {
                _migratedUsers = null;
            }


            try
            {
                // The audience stage runs only after DetectGlobalAudiences has built the lookup.
                // Without it, names fall through to the server lookup.
                if (_webAudiences != null)
                {
                    _migratedUsers = _verifyUsers.ToArray();
                    foreach (string _user in _migratedUsers)
                    {
                        string ssiId = Constants.XPLICA_NULL;

                        if (_user.Trim() != string.Empty)
                        {
                            // The key is lower-cased to match how DetectGlobalAudiences stored it,
                            // then trimmed.
                            string _userKey = _user.ToLowerInvariant().Trim();
                            if(_webAudiences.ContainsKey(_userKey))
                            {
                                ssiId = _webAudiences[_userKey].AudienceID;
                            }
                            
                            if (ssiId != Constants.XPLICA_NULL)
                            {
                                // A name that failed as a group but matches an audience is taken
                                // off the failed list, so only names that fail every stage that
                                // ran are reported.
                                if (_failedUsers.Contains(_user))
                                {
                                    _failedUsers.Remove(_user);
                                }
                                _verifyUsers.Remove(_user);
                                if (string.IsNullOrEmpty(nativeGlobalAudiences))
                                {
                                    nativeGlobalAudiences = ssiId.Trim();
                                }
                                else
                                {
                                    nativeGlobalAudiences += Constants.USER_GROUP_SEPARATOR + ssiId.Trim();
                                }
                            }
                            else
                            {
                                // Names missing from both groups and audiences are kept in
                                // _failedUsers for the final stage to retry.
                                if (!_failedUsers.Contains(_user))
                                {
                                    _failedUsers.Add(_user);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_UPLOAD_VALUES_UNRESOLVED_USERS, Resources.XPLICA_UNRESOLVED_USERS_AUDIENCE_STAGE, ex.Message);
            }
            finally
            {
                _migratedUsers = null;
            }

            try
            {
                // The final stage asks the connected service by name. An empty or null answer
                // counts as unresolved.
                if (_dataAccessManager != null && _dataAccessManager.IsConnected)
                {
                    _migratedUsers = _verifyUsers.ToArray();
                    foreach (string _user in _migratedUsers)
                    {
                        string ssiId = Constants.XPLICA_NULL;

                        if (_user.Trim() != string.Empty)
                        {
                            ssiId = _dataAccessManager.GetGlobalAudiencesByName(_user.Trim());
                            if (!string.IsNullOrEmpty(ssiId))
                            {
                                // When the id starts with SHAREPOINT_GLOBAL_AUDIENCE_PREFIX (in
                                // any case), the first seven characters are dropped and the
                                // remainder is stored.
                                if (ssiId.StartsWith(Constants.SHAREPOINT_GLOBAL_AUDIENCE_PREFIX, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    ssiId = ssiId.Substring(7);
                                }
                                if (_failedUsers.Contains(_user))
                                {
                                    _failedUsers.Remove(_user);
                                }
                                // Ids from this stage are joined with GLOBAL_AUDIENCE_SEPARATOR,
                                // while web audience ids use USER_GROUP_SEPARATOR.
                                _verifyUsers.Remove(_user);
                                if (string.IsNullOrEmpty(voipData))
                                {
                                    voipData = ssiId.Trim();
                                }
                                else
                                {
                                    // Separators appear only between ids, never at the end. By
                                    // contrast, each group name adds a trailing
                                    // USER_GROUP_SEPARATOR.
                                    voipData += Constants.GLOBAL_AUDIENCE_SEPARATOR + ssiId.Trim();
                                }
                            }
                            else
                            {
                                if (!_failedUsers.Contains(_user))
                                {
                                    _failedUsers.Add(_user);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_UPLOAD_VALUES_UNRESOLVED_USERS, Resources.XPLICA_UNRESOLVED_USERS_GLOBAL_AUDIENCE_STAGE, ex.Message);
            }
            finally
            {
                _migratedUsers = null;
            }


            // The two VOIP_SEPARATOR markers are always written, even when a section is empty, so
            // the three sections keep fixed positions. Example: "Owners;Sales", where Owners is a
            // group and Sales is a web audience with id X, gives X, separator, separator, then
            // "Owners" followed by its separator, and returns an empty string.
            nativeUsers = string.Empty;
            if (!string.IsNullOrEmpty(nativeGlobalAudiences))
            {
                nativeUsers += nativeGlobalAudiences;
            }
            nativeUsers += Constants.VOIP_SEPARATOR;
            if (!string.IsNullOrEmpty(voipData))
            {
                nativeUsers += voipData;
            }
            nativeUsers += Constants.VOIP_SEPARATOR;

            if (!string.IsNullOrEmpty(groupUsers))
            {
                nativeUsers += groupUsers;
            }
            globalAudienceText = nativeUsers;

            // Unresolved names keep their original, untrimmed text and are joined with
            // XPLICA_SEPARATOR. An empty result means every non-blank name was resolved.
            return string.Join(Constants.XPLICA_SEPARATOR, _failedUsers.ToArray());
        }


        /// <summary>
        /// Process any LOB field-specific metadata required for migration to SharePoint.
        /// </summary>
        /// <param name="SPObject">The object whose LOB meta-data is being processed for migration.</param>
        /// <param name="spField">The metadata field details for which the value needs to be processed.</param>
        /// <param name="fieldValue">Data value for the metadata being migrated.</param>
        /// <param name="encodedPropKey">The encoded property key for specified field value.</param>
        internal string ProcessMigratingBDCFieldValues(Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject SPObject, SPField spField, string fieldValue, out string encodedPropKey)
        {
            // Uses ProcessLobValue to look up the BDC entity for fieldValue. When an entity is
            // found, writes its encoded key to the related field and fills any secondary fields
            // defined by that entity. Returns the message from ProcessLobValue, which is empty on
            // success. Nothing is written when no entity is found.
            string throwMessage = null;
            string lobFieldValue = null;
            LobSystemDetails _lobSystem = null;

            // ProcessLobValue may return a cached entity, so several items can share the same
            // LobSystemDetails instance.
            throwMessage = ProcessLobValue(spField, fieldValue, out encodedPropKey, out _lobSystem);

            // The caller's fieldValue is discarded here, and the variable is reused to hold the
            // value that gets written.
            fieldValue = string.Empty;
            if (_lobSystem != null)

            {
                try
                {
                    // The type check is exact, not an is-check. List items receive the plain
                    // encoded key. Files, folders and any other type receive it with
                    // MIGRATING_CUSTOM_VALUE_PREFIX in front.
                    if (typeof(SPListItem).Equals(SPObject.GetType()))
                    {
                        fieldValue = encodedPropKey;
                    }
                    else
                    {
                        fieldValue = Constants.MIGRATING_CUSTOM_VALUE_PREFIX + encodedPropKey;
                    }

                    // When _moveContext.BaseType is 1, the related field's name is converted with
                    // TowerUtil.GetMigratedFieldInternalName before the write.
                    lobFieldValue = spField.RelatedField;
                    if (_moveContext != null && _moveContext.BaseType == 1)
                    {
                        lobFieldValue = TowerUtil.GetMigratedFieldInternalName(spField.RelatedField);
                    }
                    SetMetadataValue(SPObject, lobFieldValue, fieldValue);
                    fieldValue = null;

                    // Each secondary value can be used twice: once as the primary column's own
                    // value when its name matches spField.BdcField, and once to fill a separate
                    // column listed in spField.BdcSecondaryFields.
                    foreach (SecondaryBdcDetails secondaryBDC in _lobSystem.SecondaryBdcValues)
                    {
                        // When a secondary value matches, encodedPropKey is reassigned, so the
                        // caller's out value becomes that secondary value instead of the entity's
                        // key.
                        if (string.Equals(secondaryBDC.SecondaryBdcFieldName, spField.BdcField, StringComparison.InvariantCultureIgnoreCase))
                        {
                            encodedPropKey = secondaryBDC.SecondaryBdcFieldValue;
                            if (typeof(SPListItem).Equals(SPObject.GetType()))
                            {
                                fieldValue = encodedPropKey;
                            }
                            else
                            {
                                fieldValue = Constants.MIGRATING_CUSTOM_VALUE_PREFIX + encodedPropKey;
                            }
                            SetMetadataValue(SPObject, spField.InternalName, fieldValue);
                        }

                        // BdcSecondaryFields is keyed by the URL-encoded secondary field name, so
                        // the name is encoded the same way before the lookup.
                        String name = HttpUtility.UrlEncode(secondaryBDC.SecondaryBdcFieldName);
                        if (spField.BdcSecondaryFields.ContainsKey(name))
                        {
                            String _FieldData = string.Empty;
                            String secondaryXPlicaFieldInternalName = string.Empty;
                            secondaryXPlicaFieldInternalName = spField.BdcSecondaryFields[name];
                            if (_moveContext != null)
                            {
                                IList fieldCollection = _moveContext.Fields;
                                // The scan skips spField itself and stops at the first column
                                // whose internal name matches, case-insensitively. If one column
                                // fails, its error is logged and the scan moves on to the next
                                // column.
                                foreach (SPField _columnEntity in fieldCollection)
                                {
                                    try
                                    {
                                        if (!_columnEntity.Equals(spField))
                                        {
                                            if (string.Equals(secondaryXPlicaFieldInternalName, _columnEntity.InternalName, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // _FieldData receives the result of this call but is
                                                // not read afterwards.
                                                ProcessMigratingBDCFieldSecondaryValues(SPObject, _columnEntity, secondaryBDC.SecondaryBdcFieldValue, out _FieldData);
                                                break;
                                            }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_LOB_SECONDARY_MD_ALTER_EXCEPTION, Resources.XPLICA_LOB_SECONDARY_MD_FIELD_EXCEPTION, ex.Message);
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any failure after the primary write is only logged, so the primary value may
                    // already have been set even though the secondary fields were not.
                    XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_LOB_SECONDARY_MD_ALTER_EXCEPTION, ex.Message);
                }
            }
            return throwMessage;
        }

        /// <summary>
        /// Writes one metadata value by dispatching on the object's exact runtime type: SPFile,
        /// SPFolder or SPListItem. Any other type, including subclasses of these three, is ignored
        /// without an error.
        /// </summary>
        internal void SetMetadataValue(Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject SPObject, String metadataField, String metadataValue)
        {
            if (typeof(SPFile).Equals(SPObject.GetType()))
            {
                SPFile file = null;
                file = SPObject as SPFile;
                file.SetMetadataValue(metadataField, metadataValue);
                file = null;
                return;
            }
            if (typeof(SPFolder).Equals(SPObject.GetType()))
            {
                SPFolder folder = null;
                folder = SPObject as SPFolder;
                folder.SetMetadataValue(metadataField, metadataValue);
                folder = null;
                return;
            }
            if (typeof(SPListItem).Equals(SPObject.GetType()))
            {
                SPListItem listItem = null;
                listItem = SPObject as SPListItem;
                listItem.SetMetadataValue(metadataField, metadataValue);
                listItem = null;
            }
        }

        /// <summary>
        /// Splits a BDC lookup value into an entity name and a key, and returns false when it
        /// cannot. Values with MIGRATING_LOB_VALUE_PREFIX use the last
        /// MIGRATING_LOB_FIELD_SEPARATOR. Other values split at the first colon. The argument must
        /// not be null, because StartsWith is called outside the try blocks.
        /// </summary>
        internal static Boolean SplitBDCEntityFieldsForEncodedFieldKey(String migratedFieldValue, out String entityName, out String entityFieldKey)
        {
            Boolean isSplitedSuccess = false;
            entityName = string.Empty;
            entityFieldKey = string.Empty;

            if ((migratedFieldValue.StartsWith(Constants.MIGRATING_LOB_VALUE_PREFIX, StringComparison.InvariantCultureIgnoreCase)) && migratedFieldValue.LastIndexOf(Constants.MIGRATING_LOB_FIELD_SEPARATOR, StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                try
                {
                    // The entity name runs from index 7 up to the last separator, and the key
                    // starts seven characters after that separator. Positions that do not fit
                    // these offsets throw; the catch logs the error and the method returns false.
                    int entityNameSeparatorIndex = migratedFieldValue.LastIndexOf(Constants.MIGRATING_LOB_FIELD_SEPARATOR, StringComparison.InvariantCultureIgnoreCase);
                    entityFieldKey = migratedFieldValue.Substring(entityNameSeparatorIndex + 7);
                    entityName = migratedFieldValue.Substring(7, entityNameSeparatorIndex - 7);
                    isSplitedSuccess = true;
                }
                catch (Exception ex)
                {
                    XPlicaLogManager.LoggerInstance.WriteToLog(Resources.BDC_MD, Resources.XPLICA_LOB_SPLIT_VALUE_EXCEPTION_MESSAGE, Resources.XPLICA_LOB_SPLIT_SPECIFIC_ERROR_MESSAGE, ex.Message);
                }
            }
            else
            {
                try
                {
                    // Example: "Customer:123" gives entity "Customer" and key "123". "a:b:c" gives
                    // "a" and "b:c". A value with no colon returns false and leaves both outputs
                    // empty.
                    int entityNameSeparatorIndex = migratedFieldValue.IndexOf(':');
                    if (entityNameSeparatorIndex > -1)
                    {
                        entityName = migratedFieldValue.Substring(0, entityNameSeparatorIndex);
                        entityFieldKey = migratedFieldValue.Substring(entityNameSeparatorIndex + 1);
                        isSplitedSuccess = true;
                    }
                }
                catch (Exception ex)
                {
                    XPlicaLogManager.LoggerInstance.WriteToLog(Resources.BDC_MD, Resources.XPLICA_LOB_SPLIT_VALUE_EXCEPTION_MESSAGE, Resources.XPLICA_LOB_SPLIT_GENERAL_ERROR_MESSAGE, ex.Message);
                }
            }
            return isSplitedSuccess;
        }

        /// <summary>
        /// Looks up the BDC entity for one value and returns an error message, which is empty on
        /// success. It also returns the encoded key and the entity details. Successful lookups are
        /// cached in _lobCacheSID under the raw value, so repeated values skip the service call.
        /// </summary>
        internal String ProcessLobValue(SPField columnEntity, String metaFieldValue, out String encodedFieldKey, out LobSystemDetails lobSystemInstance)
        {
            String exception = String.Empty;
            String fieldName;
            String decodedFieldKey;
            KeyValuePair<String, LobSystemDetails> _cachedLobDetails;

            encodedFieldKey = String.Empty;
            lobSystemInstance = null;
            try
            {
                // A null or blank value returns an empty message with encodedFieldKey empty and
                // lobSystemInstance null. ProcessMigratingBDCFieldValues then writes nothing.
                if (metaFieldValue != null && metaFieldValue.Trim() != string.Empty)
                {
                    // When the manager is missing or disconnected, the method returns a message
                    // naming the column instead of attempting a lookup.
                    if (_dataAccessManager != null && _dataAccessManager.IsConnected)
                    {
                        // The cache key is only the value, not the column. The same value in a
                        // different column reuses the entry stored first.
                        if (_lobCacheSID != null && _lobCacheSID.ContainsKey(metaFieldValue))
                        {
                            _cachedLobDetails = _lobCacheSID[metaFieldValue];
                            encodedFieldKey = _cachedLobDetails.Key;
                            lobSystemInstance = _cachedLobDetails.Value;
                            XPlicaLogManager.LoggerInstance.WriteToLog(Resources.BDC_MD, Resources.XPLICA_LOB_METADATA_RETRIVE_ERROR_MESSAGE, Resources.XPLICA_LOB_MD_TYPE_REUSED_MESSAGE, metaFieldValue);
                        }
                        else
                        {
                            // A value containing a colon is split into an entity name and key and
                            // sent to the six-argument GetLobProperties. A value without a colon
                            // is sent whole to the five-argument form.
                            if (metaFieldValue.IndexOf(':') >= 0)
                            {
                                if (SPExporter.SplitBDCEntityFieldsForEncodedFieldKey(metaFieldValue, out fieldName, out decodedFieldKey))
                                {
                                    lobSystemInstance = _dataAccessManager.GetLobProperties(_moveContext.ParentWeb.Url, _moveContext.ID.ToString(), columnEntity.InternalName, fieldName, decodedFieldKey, out exception);
                                }
                                else
                                {
                                    exception = Resources.XPLICA_LOB_METADATA_CANNOT_SPLIT_ERROR_MESSAGE_FIELD_NAME_PREFIX + columnEntity.DisplayName + Resources.XPLICA_LOB_METADATA_CANNOT_SPLIT_ERROR_MESSAGE_FIELD_NAME_SUFFIX;
                                }
                            }
                            else
                            {
                                lobSystemInstance = _dataAccessManager.GetLobProperties(_moveContext.ParentWeb.Url, _moveContext.ID.ToString(), columnEntity.InternalName, metaFieldValue, out exception);
                            }

                            if (lobSystemInstance != null)
                            {
                                encodedFieldKey = lobSystemInstance.EncodedPropertyFieldKey;
                                if (_lobCacheSID == null)
                                {
                                    _lobCacheSID = new Dictionary<string, KeyValuePair<string, LobSystemDetails>>();
                                }

                                // Only successful lookups are cached, so a failed value is looked
                                // up again the next time it appears.
                                if (_lobCacheSID != null && !_lobCacheSID.ContainsKey(metaFieldValue))
                                {
                                    _lobCacheSID.Add(metaFieldValue, new KeyValuePair<string, LobSystemDetails>(encodedFieldKey, lobSystemInstance));
                                }
                            }
                            else
                            {
                                // The service's own message is wrapped in the column-specific
                                // prefix and suffix, replacing the text the service returned.
                                exception = Resources.XPLICA_LOB_METADATA_FIELD_NAME_PREFIX + columnEntity.DisplayName + Resources.XPLICA_LOB_METADATA_FIELD_NAME_SUFFIX_PREFIX + exception + Resources.XPLICA_LOB_METADATA_FIELD_NAME_SUFFIX;
                            }
                        }
                    }
                    else
                    {
                        // This message reuses the suffix from the split-failure message.
                        exception = Resources.XPLICA_LOB_METADATA_INVALID3_ERROR_MESSAGE_FIELD_NAME_PREFIX + columnEntity.DisplayName + Resources.XPLICA_LOB_METADATA_CANNOT_SPLIT_ERROR_MESSAGE_FIELD_NAME_SUFFIX;
                    }
                }
            }
            catch (Exception ex)
            {
                // On an exception, only the key is reset. lobSystemInstance keeps whatever it held
                // at that point.
                encodedFieldKey = string.Empty;
                exception = ex.Message;
                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_LOB_METADATA_RETRIVE_ERROR_MESSAGE, Resources.XPLICA_LOB_METADATA_RETRIVE_EXCEPTION_MESSAGE, ex.Message);
            }

            return exception;
        }

        /// <summary>
        /// Returns the encoded form of a property name from the connected service. It returns an
        /// empty string when disconnected or when the call fails, and the failure is logged.
        /// </summary>
        internal string GetEncodedProperty(string propertyName)
        {
            string encodedString = string.Empty;
            try
            {
                if (_dataAccessManager != null && _dataAccessManager.IsConnected)
                {
                    encodedString = _dataAccessManager.EncodePropertyKey(propertyName);
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_GENERAL_ERROR_MESSAGE, Resources.XPLICA_LOB_METADATA_ENCODE_ERROR_MESSAGE, ex.Message);
            }

            return encodedString;
        }

        /// <summary>
        /// Uses the BDC resolve web service to turn a secondary field value into an entity
        /// identifier. Returns the identifier for a unique or multiple match, or an empty string
        /// for no match or a failure.
        /// </summary>
        internal string ProcessMigratingBDCFieldSecondaryValues(SPField spField, string fieldValue, string encodedPropertyKey)
        {
            BDCFieldsResolver resolver = null;
            ResolveResult resolveResult = null;
            String finalValue = string.Empty;
            try
            {
                resolver = new BDCFieldsResolver();
                // The endpoint is built from the parent web URL plus BDC_RESOLVE_API_BACKPATH and
                // uses the request manager's credentials.
                resolver.Url = _moveContext.ParentWeb.Url + Constants.BDC_RESOLVE_API_BACKPATH;
                resolver.Credentials = _moveContext.RequestManager.Credentials;

                resolveResult = resolver.Resolve(spField.LobSystemInstance, spField.LobEntityName, encodedPropertyKey, fieldValue);
                // A multiple match is accepted as well as a unique one, and the identifier carried
                // in the result is used.
                if (resolveResult.Status == ResolveStatus.UniqueMatch || resolveResult.Status == ResolveStatus.MultipleMatch)
                {
                    finalValue = resolveResult.Identifier.Value;
                }
            }
            catch (Exception ex)
            {
                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_LOB_RESOLVER_WEBSERVICE_EXCEPTION, ex.Message);
            }
            finally
            {
                if (resolver != null)
                {
                    resolver.Dispose();
                    resolver = null;
                }
            }
            return finalValue;
        }

        /// <summary>
        /// Resolves managed-metadata values for single-term and multi-term fields. Each resolved
        /// term is written twice: once as a WssId-prefixed value in the field, and once as
        /// label-and-GUID text in the hidden note field. Returns a message describing anything that
        /// could not be resolved, or an empty string. Field types other than the two taxonomy types
        /// are left untouched.
        /// </summary>
        internal string ProcessMigratingTaxonomyFieldValues(Pelvera.SharePoint.Remoting.RequestManagement.IRemoteObject SPObject, SPField spField, String migratedFieldValue, out String fieldValue)
        {
            int maxItemViews = 100;
            string migrationException = string.Empty;
            string taxonomyWssIdValue = string.Empty;
            fieldValue = string.Empty;
            string unResolvedTerms = string.Empty;
            string restUnResolvedTerms = string.Empty;
            switch (spField.Type)
            {
                case Constants.SPFIELDTYPE_TAXONOMY:
                    {
                        if (!string.IsNullOrEmpty(migratedFieldValue))
                        {
                            #region SINGLE VALUED
                            String metaFieldValue = String.Empty;
                            int taxonomyWssIdInt = -1;
                            try
                            {
                                maxItemViews = spField.ParentList.MaxTaxonomyCollectionResultSize;
                                metaFieldValue = migratedFieldValue.Trim();
                                TermDetails term = null;
                                // A single-term field rejects any semicolon after the first
                                // character. The value is then not written, and the returned
                                // message says multiple values are not allowed.
                                if (metaFieldValue.IndexOf(';') > 0)
                                {
                                    migrationException = Resources.XPLICA_INFO_MULTIPLEVALUE_NOT_ALLOWED_PREFIX + spField.DisplayName + Resources.XPLICA_INFO_FIELD_HAS_TAXONOMY_TYPE_SUFFIX;
                                }
                                else if (_dataAccessManager != null && _dataAccessManager.IsConnected)
                                {
                                    // The connected path searches the term store through
                                    // GetTermBasedValues. When nothing is found and the field
                                    // allows fill-in, it creates the term.
                                    term = GetTermBasedValues(spField, metaFieldValue, maxItemViews);

                                    if (term == null && spField.AllowTaxonomyFillInChoice)
                                    {
                                        try
                                        {
                                            term = CreateTermsBasedValues(spField, metaFieldValue);
                                        }
                                        catch (InvalidTermLabelException)
                                        {
                                            term = null;
                                            migrationException = Resources.XPLICA_INFO_TAXONOMY_TERM_LABEL_INVALID_PREFIX + metaFieldValue + Resources.XPLICA_INFO_TAXONOMY_TERM_LABEL_INVALID_SUFFIX;
                                        }
                                        catch (System.Exception ex)
                                        {
                                            term = null;
                                            migrationException = ex.Message;
                                        }
                                    }

                                    if (term != null)
                                    {
                                        // A term whose WssID is not numeric is stored with -1. The
                                        // field is then queued in _taxonomyPendingFixes below.
                                        if (!int.TryParse(term.TermWssID, out taxonomyWssIdInt))
                                        {
                                            taxonomyWssIdInt = -1;
                                        }
                                        // Example: a term with label L, GUID G and WssID 5 gives
                                        // the note value L, TERMLABEL_TERMGUID_COMB_SEPARATOR, G.
                                        // The field value is "5", then
                                        // HEADER_KEY_MULTIPLE_PEOPLES, then that note value.
                                        fieldValue = term.TermLabel + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR + term.TermGUID;
                                        taxonomyWssIdValue = taxonomyWssIdInt + Constants.HEADER_KEY_MULTIPLE_PEOPLES + fieldValue;
                                    }
                                    else
                                    {
                                        if (string.IsNullOrEmpty(migrationException))
                                        {
                                            unResolvedTerms = metaFieldValue;
                                            migrationException = Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE1 + unResolvedTerms + Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE2 + spField.DisplayName + Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE3;
                                        }
                                    }
                                    // The field is written only when no message has been set. An
                                    // invalid label, a failed creation or an unfound term leaves
                                    // the field unchanged.
                                    if (string.IsNullOrEmpty(migrationException))
                                    {
                                        if (!string.IsNullOrEmpty(taxonomyWssIdValue))
                                        {
                                            try
                                            {
                                                string fieldValue1 = taxonomyWssIdValue;
                                                string fieldValue2 = fieldValue;
                                                // _taxonomyPendingFixes holds each field at most
                                                // once, however many items need a fix.
                                                if (taxonomyWssIdInt == -1 && !_taxonomyPendingFixes.Contains(spField))
                                                {
                                                    _taxonomyPendingFixes.Add(spField);
                                                }
                                                //there is no need to remove this extra value. Just set in WssId and Note fields value without any parsing.                                            
                                                SetTaxonomyMetadataValue(SPObject, spField.InternalName, fieldValue1);
                                                SetTaxonomyMetadataValue(SPObject, spField.TaxonomyHiddenNoteFieldInternalName, fieldValue2);
                                            }
                                            catch (System.Exception ex)
                                            {
                                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_SETTING_TAXONOMY_VALUE_ERROR, Resources.XPLICA_SETTING_TAXONOMY_SINGLE_VALUE_NOTE_ERROR, spField.DisplayName, ex.Message);
                                            }
                                        }
                                    }
                                }
                                else if (spField != null)
                                {
                                    // Without a connected manager, the field's own consumer lookup
                                    // is used. The WssID is never known on this path, so every
                                    // written value carries -1 and the field is always queued.
                                    SPField.TaxonomyServiceConsumer.TermDetails consumerTerm = spField.GetTermDetails(metaFieldValue);

                                    if (consumerTerm == null && spField.AllowTaxonomyFillInChoice)
                                    {
                                        try
                                        {
                                            consumerTerm = CreateConsumerTermsBasedValues(spField, metaFieldValue);
                                        }
                                        catch (InvalidTermLabelException)
                                        {
                                            consumerTerm = null;
                                            migrationException = Resources.XPLICA_INFO_TAXONOMY_TERM_LABEL_INVALID_PREFIX + metaFieldValue + Resources.XPLICA_INFO_TAXONOMY_TERM_LABEL_INVALID_SUFFIX;
                                        }
                                        catch (System.Exception ex)
                                        {
                                            consumerTerm = null;
                                            migrationException = ex.Message;
                                        }
                                    }

                                    if (consumerTerm != null)
                                    {
                                        fieldValue = consumerTerm.TermLabel + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR + consumerTerm.TermGuid;
                                        taxonomyWssIdValue = taxonomyWssIdInt + Constants.HEADER_KEY_MULTIPLE_PEOPLES + fieldValue;
                                    }
                                    else
                                    {
                                        if (string.IsNullOrEmpty(migrationException))
                                        {
                                            unResolvedTerms = metaFieldValue;
                                            migrationException = Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE1 + unResolvedTerms + Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE2 + spField.DisplayName + Resources.XPLICA_TAXONOMY_TERM_NOT_AVAILABLE3;
                                        }
                                    }
                                    if (string.IsNullOrEmpty(migrationException))
                                    {
                                        if (!string.IsNullOrEmpty(taxonomyWssIdValue))
                                        {
                                            try
                                            {
                                                string fieldValue1 = taxonomyWssIdValue;
                                                string fieldValue2 = fieldValue;
                                                if (taxonomyWssIdInt == -1 && !_taxonomyPendingFixes.Contains(spField))
                                                {
                                                    _taxonomyPendingFixes.Add(spField);
                                                }
                                                SetTaxonomyMetadataValue(SPObject, spField.InternalName, fieldValue1);
                                                SetTaxonomyMetadataValue(SPObject, spField.TaxonomyHiddenNoteFieldInternalName, fieldValue2);
                                            }
                                            catch (System.Exception ex)
                                            {
                                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.XPLICA_TAXONOMY_CONSUMER_WARNING, Resources.XPLICA_TAXONOMY_CONSUMER_WARNING_MESSAGE, Resources.XPLICA_SETTING_TAXONOMY_SINGLE_VALUE_NOTE_ERROR, spField.DisplayName, ex.Message);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    migrationException = Resources.XPLICA_INFO_FIELD_HAS_TAXONOMY_TYPE_PREFIX + spField.DisplayName + Resources.XPLICA_INFO_FIELD_HAS_TAXONOMY_TYPE_SUFFIX;
                                }
                            }
                            catch (System.Exception ex)
                            {
                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_SETTING_TAXONOMY_VALUE_ERROR, ex.Message);
                            }
                            #endregion SINGLE VALUED
                        }
                        else
                        {
                            string defaultMetaValue = string.Empty;
                            // For an empty value, a required field (or one listed in
                            // _taxMeta.RequiredColumns) takes its default from taxonomytDefualts
                            // first, then from the field's DefaultValue. A missing default is only
                            // logged.
                            if (spField.Required || (_taxMeta != null && _taxMeta.RequiredColumns.Contains(spField.InternalName)))
                            {
                                if (taxonomytDefualts != null && taxonomytDefualts.ContainsKey(spField.InternalName))
                                {
                                    defaultMetaValue = taxonomytDefualts[spField.InternalName];
                                }
                                else
                                {
                                    defaultMetaValue = spField.DefaultValue;
                                }

                                if (string.IsNullOrEmpty(defaultMetaValue))
                                {
                                    XPlicaLogManager.LoggerInstance.WriteToLog(Resources.XPLICA_WARNING_MIG, Resources.XPLICA_INFO_REQUIRED_MANAGED_METADATA_EMPTY_PREFIX, spField.DisplayName, Resources.XPLICA_INFO_REQUIRED_MANAGED_METADATA_EMPTY_SUFFIX);
                                }
                            }
                            // The write happens even when the default is empty and even for
                            // optional fields, so an empty source value clears the target field.
                            SetTaxonomyMetadataValue(SPObject, spField.InternalName, defaultMetaValue);
                        }
                    }
                    break;
                case Constants.SPFIELDTYPE_TAXONOMY_MULTI:
                    {
                        if (!string.IsNullOrEmpty(migratedFieldValue))
                        {
                            #region MULTI VALUED
                            String metaFieldValue = String.Empty;
                            int taxonomyWssIdInt = -1;
                            bool hasPendingWssId = false;

                            try
                            {
                                maxItemViews = spField.ParentList.MaxTaxonomyCollectionResultSize;
                                metaFieldValue = migratedFieldValue.Trim();

                                // The deleted-taxonomy field is not resolved. Its raw text is
                                // written with MIGRATING_CUSTOM_VALUE_PREFIX into
                                // STR_DELETED_TAXONOMY_FIELD.
                                if (spField.InternalName.Equals(Constants.ENTERPRISE_META_DELETED_TAXONOMY_FIELD, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    SetMetadataValue(SPObject, Constants.STR_DELETED_TAXONOMY_FIELD, Constants.MIGRATING_CUSTOM_VALUE_PREFIX + metaFieldValue);
                                }
                                else if (_dataAccessManager != null && _dataAccessManager.IsConnected)
                                {
                                    string[] terms = null;
                                    // Terms are split on semicolons with empty entries dropped, so
                                    // "A;;B;" yields A and B.
                                    terms = metaFieldValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                    if (terms != null)
                                    {
                                        foreach (string term in terms)
                                        {
                                            TermDetails termDetails = GetTermBasedValues(spField, term, maxItemViews);

                                            if (termDetails == null && spField.AllowTaxonomyFillInChoice)
                                            {
                                                try
                                                {
                                                    termDetails = CreateTermsBasedValues(spField, term);
                                                }
                                                catch (InvalidTermLabelException)
                                                {
                                                    termDetails = null;
                                                    // Invalid labels are collected separately from
                                                    // unresolved terms. In the final message they take
                                                    // precedence over unresolved terms.
                                                    restUnResolvedTerms += term + Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR;
                                                }
                                                catch (System.Exception ex)
                                                {
                                                    termDetails = null;
                                                    // Any other creation error sets migrationException.
                                                    // That stops the field from being written and keeps
                                                    // later failures out of unResolvedTerms.
                                                    migrationException = ex.Message;
                                                }
                                            }

                                            if (termDetails != null)
                                            {
                                                // taxonomyWssIdInt holds only the last term's id, so
                                                // hasPendingWssId is what records that some earlier
                                                // term had no numeric id.
                                                if (!int.TryParse(termDetails.TermWssID, out taxonomyWssIdInt))
                                                {
                                                    taxonomyWssIdInt = -1;
                                                    hasPendingWssId = true;
                                                }
                                                // Every term adds a trailing list separator to the
                                                // note value. The WssId value alternates id and
                                                // label-GUID pairs, each followed by
                                                // HEADER_KEY_MULTIPLE_PEOPLES.
                                                fieldValue += termDetails.TermLabel + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR + termDetails.TermGUID + Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR;
                                                taxonomyWssIdValue += taxonomyWssIdInt + Constants.HEADER_KEY_MULTIPLE_PEOPLES + termDetails.TermLabel + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR + termDetails.TermGUID + Constants.HEADER_KEY_MULTIPLE_PEOPLES;
                                            }
                                            else
                                            {
                                                if (string.IsNullOrEmpty(migrationException))
                                                {
                                                    unResolvedTerms += term + Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR;
                                                }
                                            }
                                        }
                                    }
                                    // Resolved terms are written before the unresolved ones are
                                    // reported. A partly resolved value is therefore stored and
                                    // also returns a message listing the terms that were left out.
                                    if (string.IsNullOrEmpty(migrationException))
                                    {
                                        if (!string.IsNullOrEmpty(taxonomyWssIdValue))
                                        {
                                            try
                                            {
                                                string fieldValue1 = taxonomyWssIdValue;
                                                string fieldValue2 = fieldValue;
                                                // The field is queued when any resolved term had
                                                // no numeric id.
                                                if ((taxonomyWssIdInt == -1 || hasPendingWssId) && !_taxonomyPendingFixes.Contains(spField))
                                                {
                                                    _taxonomyPendingFixes.Add(spField);
                                                }
                                                SetTaxonomyMetadataValue(SPObject, spField.InternalName, fieldValue1);
                                                SetTaxonomyMetadataValue(SPObject, spField.TaxonomyHiddenNoteFieldInternalName, fieldValue2);

                                            }
                                            catch (System.Exception ex)
                                            {
                                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_SETTING_TAXONOMY_VALUE_ERROR, Resources.XPLICA_SETTING_TAXONOMY_MULTI_VALUE_NOTE_ERROR, spField.DisplayName, ex.Message);
                                            }
                                        }
                                    }

                                    // These assignments replace any exception message set earlier
                                    // in the loop.
                                    if (!string.IsNullOrEmpty(restUnResolvedTerms))
                                    {
                                        migrationException = Resources.XPLICA_INFO_TAXONOMYMULTI_TERM1_CANNOT_BE_RESOLVED + spField.DisplayName + Resources.XPLICA_INFO_TAXONOMYMULTI_TERM2_INVALID + restUnResolvedTerms;
                                    }
                                    else if (!string.IsNullOrEmpty(unResolvedTerms))
                                    {
                                        migrationException = Resources.XPLICA_INFO_TAXONOMYMULTI_TERM1_CANNOT_BE_RESOLVED + spField.DisplayName + Resources.XPLICA_INFO_TAXONOMYMULTI_TERM2_CANNOT_BE_RESOLVED + unResolvedTerms;
                                    }
                                }
                                else if (spField != null)
                                {
                                    // The consumer path works the same way as the connected path,
                                    // except that ids stay -1, so the field is always queued when
                                    // anything is written.
                                    string[] consumerTerms = null;
                                    consumerTerms = metaFieldValue.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                    if (consumerTerms != null)
                                    {
                                        foreach (string term in consumerTerms)
                                        {
                                            SPField.TaxonomyServiceConsumer.TermDetails consumerTerm = spField.GetTermDetails(term);

                                            if (consumerTerm == null && spField.AllowTaxonomyFillInChoice)
                                            {
                                                try
                                                {
                                                    consumerTerm = CreateConsumerTermsBasedValues(spField, term);
                                                }
                                                catch (InvalidTermLabelException)
                                                {
                                                    consumerTerm = null;
                                                    restUnResolvedTerms += term + Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR;
                                                }
                                                catch (System.Exception ex)
                                                {
                                                    consumerTerm = null;
                                                    migrationException = ex.Message;
                                                }
                                            }

                                            if (consumerTerm != null)
                                            {
                                                // Unlike the connected path, separators are added
                                                // only between entries here, and the two format
                                                // strings control the layout of each entry.
                                                fieldValue += string.Format(Constants.TAXONOMY_NOTE_VALUE_FORMAT, string.IsNullOrWhiteSpace(fieldValue) ? "" : Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR, consumerTerm.TermLabel, consumerTerm.TermGuid);
                                                taxonomyWssIdValue += string.Format(Constants.TAXONOMY_WSSID_VALUE_FORMAT, string.IsNullOrWhiteSpace(taxonomyWssIdValue) ? "" : Constants.HEADER_KEY_MULTIPLE_PEOPLES, taxonomyWssIdInt, consumerTerm.TermLabel, consumerTerm.TermGuid);
                                            }
                                            else
                                            {
                                                if (string.IsNullOrEmpty(migrationException))
                                                {
                                                    unResolvedTerms += term + Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR;
                                                }
                                            }
                                        }
                                    }
                                    if (string.IsNullOrEmpty(migrationException))
                                    {
                                        if (!string.IsNullOrEmpty(taxonomyWssIdValue))
                                        {
                                            try
                                            {
                                                string fieldValue1 = taxonomyWssIdValue;
                                                string fieldValue2 = fieldValue;
                                                if (taxonomyWssIdInt == -1 && !_taxonomyPendingFixes.Contains(spField))
                                                {
                                                    _taxonomyPendingFixes.Add(spField);
                                                }
                                                SetTaxonomyMetadataValue(SPObject, spField.InternalName, fieldValue1);
                                                SetTaxonomyMetadataValue(SPObject, spField.TaxonomyHiddenNoteFieldInternalName, fieldValue2);
                                            }
                                            catch (System.Exception ex)
                                            {
                                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.XPLICA_TAXONOMY_CONSUMER_WARNING, Resources.XPLICA_TAXONOMY_CONSUMER_WARNING_MESSAGE, Resources.XPLICA_SETTING_TAXONOMY_MULTI_VALUE_NOTE_ERROR, spField.DisplayName, ex.Message);
                                            }
                                        }
                                    }

                                    if (!string.IsNullOrEmpty(restUnResolvedTerms))
                                    {
                                        migrationException = Resources.XPLICA_INFO_TAXONOMYMULTI_TERM1_CANNOT_BE_RESOLVED + spField.DisplayName + Resources.XPLICA_INFO_TAXONOMYMULTI_TERM2_INVALID + restUnResolvedTerms;
                                    }
                                    else if (!string.IsNullOrEmpty(unResolvedTerms))
                                    {
                                        migrationException = Resources.XPLICA_INFO_TAXONOMYMULTI_TERM1_CANNOT_BE_RESOLVED + spField.DisplayName + Resources.XPLICA_INFO_TAXONOMYMULTI_TERM2_CANNOT_BE_RESOLVED + unResolvedTerms;
                                    }
                                }
                                else
                                {
                                    migrationException = Resources.XPLICA_INFO_FIELD_HAS_TAXONOMY_TYPE_PREFIX + spField.DisplayName + Resources.XPLICA_INFO_FIELD_HAS_TAXONOMY_TYPE_SUFFIX;
                                }
                            }
                            catch (System.Exception ex)
                            {
                                XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_SETTING_TAXONOMY_VALUE_ERROR, ex.Message);
                            }
                            #endregion MULTI VALUED
                        }
                        else
                        {
                            // Same rule as the single-term field: required fields get a default,
                            // and the field is written even when that default is empty.
                            string defaultMetaValue = string.Empty;
                            if (spField.Required || (_taxMeta != null && _taxMeta.RequiredColumns.Contains(spField.InternalName)))
                            {
                                if (taxonomytDefualts != null && taxonomytDefualts.ContainsKey(spField.InternalName))
                                {
                                    defaultMetaValue = taxonomytDefualts[spField.InternalName];
                                }
                                else
                                {
                                    defaultMetaValue = spField.DefaultValue;
                                }

                                if (string.IsNullOrEmpty(defaultMetaValue))
                                {
                                    XPlicaLogManager.LoggerInstance.WriteToLog(Resources.EXCEPTION, Resources.XPLICA_INFO_REQUIRED_MANAGED_METADATA_MULTI_EMPTY_PREFIX, spField.DisplayName, Resources.XPLICA_INFO_REQUIRED_MANAGED_METADATA_EMPTY_SUFFIX);
                                }
                            }
                            SetTaxonomyMetadataValue(SPObject, spField.InternalName, defaultMetaValue);
                        }
                    }
                    break;
            }

            // An empty string means the field was written, or cleared, without problems.
            return migrationException;
        }

        /// <summary>
        /// Searches the term store for one term. A plain label returns the first match. A value
        /// containing TERMLABEL_TERMGUID_COMB_SEPARATOR is treated as a path: the text after the
        /// last separator is the label, and the text before it must match the candidate's parent
        /// path. Callers must have checked that _dataAccessManager is connected. Returns null when
        /// no term is found or the search fails.
        /// </summary>
        private TermDetails GetTermBasedValues(SPField spField, string taxValue, int maxItemViews)
        {
            String fieldValue = string.Empty;
            Boolean isTermMigrated = false;
            TermDetails term = null;
            string termValue = string.Empty;
            String termSetId = string.Empty;
            try
            {
                fieldValue = taxValue.Trim();
                termValue = fieldValue;
                if (fieldValue.IndexOf(Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR) >= 0)
                {
                    isTermMigrated = true;
                    int termLabelSeparator = fieldValue.LastIndexOf(Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR);
                    if (termLabelSeparator > -1)
                    {
                        termValue = fieldValue.Substring(termLabelSeparator + 1);
                        termSetId = fieldValue.Substring(0, termLabelSeparator).Trim();
                    }
                }

                //SERVICE CALL
                TermDetails[] termDetails = _dataAccessManager.SearchTermsbyTermName(spField.ContainingList.ID, spField.InternalName, termValue, maxItemViews);
                // Example: input "A<sep>B<sep>C" searches for "C" and expects the parent path
                // "A<sep>B". A candidate with TermPath "A<list>B<list>C" becomes "A<sep>B<sep>C",
                // its parent "A<sep>B" matches, and it is chosen.
                if (termDetails != null && termDetails.Length > 0)
                {
                    if (isTermMigrated)
                    {
                        foreach (TermDetails _term in termDetails)
                        {
                            string termDetailsTermSetId = string.Empty;
                            string currentTermSetId = string.Empty;
                            try
                            {
                                if (_term != null)
                                {
                                    // Replacing the list separator with the combination separator
                                    // lets the candidate's path be compared directly with the
                                    // input's path.
                                    termDetailsTermSetId = _term.TermPath.Replace(Resources.XPLICA_INFO_LIST_VALUE_SEPARATOR, Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR).Trim();
                                    int curTermSetIndex = termDetailsTermSetId.LastIndexOf(Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR);
                                    if (curTermSetIndex > -1)
                                    {
                                        // When the input path starts with the field's TermSetID
                                        // followed by the separator, the same prefix is added to
                                        // the candidate's parent path, so both paths are measured
                                        // from the term set.
                                        if (termSetId.StartsWith(spField.TermSetID + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            currentTermSetId = spField.TermSetID + Constants.TERMLABEL_TERMGUID_COMB_SEPARATOR + termDetailsTermSetId.Substring(0, curTermSetIndex).Trim();
                                        }
                                        else
                                        {
                                            currentTermSetId = termDetailsTermSetId.Substring(0, curTermSetIndex).Trim();
                                        }
                                    }
                                    else
                                    {
                                        // A candidate path with no separator is a top-level term,
                                        // so its parent is taken to be the field's term set.
                                        currentTermSetId = spField.TermSetID;
                                    }
                                }
                            }
                            catch (System.Exception ex)
                            {
                                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_TERM_STORE_ERROR, Resources.XPLICA_TERM_PATH_ERROR, taxValue, ex.Message);
                            }
                            // The comparison ignores case, and the first candidate that matches is
                            // chosen. When none match, term stays null even though the search
                            // returned results.
                            if (currentTermSetId.Equals(termSetId, StringComparison.InvariantCultureIgnoreCase))
                            {
                                //This is the once.
                                term = _term;
                                break;
                            }
                        }
                    }
                    else
                    {
                        //We can simply return the first term record.
                        term = termDetails[0];
                    }
                }
            }
            catch (Exception ex)
            {
                // Search failures are logged as warnings. A null result then lets callers try
                // creating the term or report it as unresolved.
                term = null;
                XPlicaLogManager.LoggerInstance.WriteToLog(Constants.WARNING_MIGRATING, Resources.XPLICA_TERM_STORE_ERROR, taxValue, ex.Message);
            }
            return term;
        }
    }
}
