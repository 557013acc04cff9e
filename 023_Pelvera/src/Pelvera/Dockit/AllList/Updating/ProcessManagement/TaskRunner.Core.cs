/*
 * Part of TaskRunnerCore that runs folder checks and folder enumeration against the destination
 * server, turns audience strings into compiled values, and resolves line-of-business (BDC) values
 * into property IDs and field values on remote objects. Folder calls set the shared action fields,
 * refresh the import UI, and pass a request handler to _destinationRequestManager, which reports
 * its result back through that handler. LoadGlobalAudience fills _globalAudiences, which
 * GetAudienceCompiledValue reads later, so audiences are only matched by name after that load. The
 * audience, group and property-ID steps run only when _x64updater exists and reports
 * CanUpdateSystemMetadata. Successful property-ID lookups are kept in _lobIDCacheHandler, and most
 * methods write failures to the error log instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.Dockit.AllList.Updating.BdcResolveManagement;
using Pelvera.Dockit.AllList.Updating.ItemManagement;
using Pelvera.Dockit.AllList.Updating.RemoteManagement;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.UIManagement;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Microsoft.SharePoint.Client;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region --Solid DNA Method--

        /// <summary>
        /// The answer comes back through the handler's DoesFolderContainingItems property after
        /// ProcessSPData returns. The method returns true when CanProceed is false or when the
        /// request throws, so a skipped or failed check reads as a non-empty folder.
        /// </summary>
        internal bool DoesFolderContainingItems(SPFolderItem destinationFolder, double innerProcessIndex)
        {
            // Stays true unless the request finishes and the handler reports otherwise.
            bool doesFolderContainingItems = true;

            if (this.CanProceed)
            {
                CommonRequestHandler requestHandler = null;

                // The shared action name and destination are set before UpdateImportProcessUI is
                // called, so that call runs with this request's values.
                _actionName = Resource.ActionName_DoesFolderContainingItems;

                _actionDestination = destinationFolder.ChannelFolderUrl;

                this.UpdateImportProcessUI();

                try
                {
                    requestHandler = new CommonRequestHandler(this, destinationFolder, innerProcessIndex);

                    _destinationRequestManager.ProcessSPData(RequestType.DoesFolderContainingItems, requestHandler, false, "");

                    // Read only after ProcessSPData has finished with the handler.
                    doesFolderContainingItems = requestHandler.DoesFolderContainingItems;
                }
                catch (System.Web.Services.Protocols.SoapException soapException)
                {
                    // A SOAP fault also counts as "contains items", the same as the default.
                    doesFolderContainingItems = true;

                    // For SOAP faults, the fault Detail text is logged when present, and the
                    // exception message otherwise.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_DoesFolderContainingItems, soapException.Detail != null ? soapException.Detail.InnerText : soapException.Message, destinationFolder.ChannelFolderUrl);
                }
                catch (Exception exception)
                {
                    doesFolderContainingItems = true;

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_DoesFolderContainingItems, exception.Message, destinationFolder.ChannelFolderUrl);
                }
                finally
                {
                    // Only the local reference is cleared; the handler is not disposed here.
                    requestHandler = null;
                }
            }

            return doesFolderContainingItems;
        }

        /// <summary>
        /// Follows the same pattern as DoesFolderContainingItems, but passes doAction on to
        /// FolderRequestHandler and returns nothing. Any outcome stays with the handler, and
        /// failures are only logged.
        /// </summary>
        internal void EnumerateFolders(SPFolderItem destinationFolder, bool doAction)
        {
            if (this.CanProceed)
            {
                FolderRequestHandler requestHandler = null;

                _actionName = Resource.ActionName_EnumerateFolders;

                _actionDestination = destinationFolder.ChannelFolderUrl;

                this.UpdateImportProcessUI();

                try
                {
                    requestHandler = new FolderRequestHandler(this, destinationFolder, doAction);

                    _destinationRequestManager.ProcessSPData(RequestType.EnumerateFolders, requestHandler, false, "");
                }
                catch (System.Web.Services.Protocols.SoapException soapException)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_EnumerateFolders, soapException.Detail != null ? soapException.Detail.InnerText : soapException.Message, destinationFolder.ChannelFolderUrl);
                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_EnumerateFolders, exception.Message, destinationFolder.ChannelFolderUrl);
                }
                finally
                {
                    requestHandler = null;
                }
            }
        }

        /// <summary>
        /// Gets the global audience collection from destination server.
        /// </summary>
        public Dictionary<string, SPGlobalAudience> GlobalAudiences
        {
            get
            {
                // Returns the dictionary itself, not a copy. Keys are audience names lower-cased
                // by LoadGlobalAudience.
                return _globalAudiences;
            }
        }

        /// <summary>
        /// Determines whether to use distinguished name for Security, Distribution groups in SharePointServer 2010.
        /// </summary>
        public bool UseDistinuguisedNameForSecurityDistributionGroupInSP2010
        {
            get
            {
                return _useDistinuguisedNameForSecurityDistributionGroupInSP2010;
            }
            set
            {
                // GetAudienceCompiledValue reads this flag when the destination's SharePoint major
                // version is 14 or higher.
                _useDistinuguisedNameForSecurityDistributionGroupInSP2010 = value;
            }
        }
        /// <summary>
        /// Does nothing unless the updater exists and can update system metadata, so
        /// _globalAudiences keeps its previous value in that case. Otherwise it is replaced with a
        /// new dictionary before loading, so a failed load leaves it empty or partly filled rather
        /// than keeping the old entries.
        /// </summary>
        internal void LoadGlobalAudience()
        {
            if ((_x64updater != null) && _x64updater.CanUpdateSystemMetadata)
            {
                _globalAudiences = new Dictionary<string, SPGlobalAudience>();

                try
                {
                    SPGlobalAudience[] globalAudiences = null;

                    globalAudiences = _x64updater.LoadGlobalAudience();

                    if (globalAudiences != null)
                    {
                        foreach (SPGlobalAudience audience in globalAudiences)
                        {
                            // Keys are lower-cased with the invariant culture, which
                            // GetAudienceCompiledValue relies on when it matches names. Two names
                            // that differ only by case make Add throw; the catch below logs this,
                            // and entries added earlier stay in the dictionary.
                            _globalAudiences.Add(audience.AudienceName.ToLowerInvariant(), audience);
                        }
                    }
                }
                catch (Exception exception)
                {
                    // The log target is built from the Unknown text, the destination server name
                    // and a closing brace.
                    string actionTarget = Resource.StringValue_Unknown + _destinationList.DestinationRequestManager.DestinationServerName0 + Resource.StringValue_CloseBrace;

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_LoadGlobalAudience, actionTarget, exception.Message);
                }
            }
        }

        /// <summary>
        /// Each entry of the value is tried in turn as a user, then as a global audience, then as a
        /// directory group, and an entry leaves the pending list at its first match. The out value
        /// holds the three matched parts; the return value joins the entries that matched nothing
        /// with AudienceSeparator.
        /// </summary>
        internal string GetAudienceCompiledValue(string value, out string compiledValue)
        {
            string userString = string.Empty;
            string globalAudienceString = string.Empty;
            string logString = string.Empty;

            List<string> audienceList = new List<string>();
            List<string> remainingAudienceList = new List<string>();

            #region -- Splitting the values --

            try
            {
                // Values wrapped in the HashHash marker at both ends are split as RPC multi-value
                // strings; any other value is split on ';'. A null value throws here, the throw is
                // logged, and the list stays empty, so the method returns an empty string and
                // compiledValue is just two component separators.
                if (value.StartsWith(Resource.StringValue_RpcMultiValueString_HashHash) && value.EndsWith(Resource.StringValue_RpcMultiValueString_HashHash))
                {
                    audienceList.AddRange(RpcText.SplitRpcMultiValueString(value));
                }
                else
                {
                    audienceList.AddRange(value.Split(';'));
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_StringOperation, Resource.MessageLog_IsRpcString, exception.Message);
            }
            #endregion -- Splitting the values --

            #region -- Resolving User --
            try
            {
                // Loops over a copy because matched entries are removed from audienceList inside
                // the loop. Only unmatched entries reach the later steps.
                foreach (string propertyValue in audienceList.ToArray())
                {
                    // This marker value means "not a user" unless the lookup below replaces it.
                    string userProperty = Resource.StringValue_RpcNotUser;

                    if (propertyValue.Trim() != string.Empty)
                    {
                        // The entry is looked up as a user or group on the destination. A null
                        // result leaves it classified as not a user.
                        Dictionary<string, string> u = _destinationList.DestinationRequestManager.GetDestinationUserValue(propertyValue.Trim(), UserIDQueryType.UserOrGroupType, true);

                        if (u != null)
                        {
                            userProperty = u[Resource.StringValue_UserProperty].ToString();
                        }

                        if (userProperty != Resource.StringValue_RpcNotUser)
                        {
                            audienceList.Remove(propertyValue);

                            // Every user entry is followed by the multi-value separator, including
                            // the last one. Users "a" and "b" give "a" + sep + "b" + sep, while
                            // the other two parts have no trailing separator.
                            userString += propertyValue.Trim() + Resource.StringValue_RpcMultiValueSeparator;
                        }
                        else
                        {
                            // Entries that are blank after trimming go to neither list. All later
                            // steps skip them as well, so they never appear in the return value.
                            remainingAudienceList.Add(propertyValue);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_StringOperation, Resource.MessageLog_Migrate2010Audience, exception.Message);
            }
            #endregion -- Resolving User --

            #region -- Getting GlobalAudience --

            try
            {
                // Skipped when no audiences were loaded, so global audience names are only matched
                // after LoadGlobalAudience has filled the dictionary.
                if (_globalAudiences != null)
                {
                    foreach (string propertyValue in audienceList.ToArray())
                    {
                        string sharePointGroup = Resource.StringValue_RpcNotUser;

                        if (propertyValue.Trim() != string.Empty)
                        {
                            // The entry is lower-cased and trimmed to match the lower-cased keys
                            // stored by LoadGlobalAudience.
                            string key = propertyValue.ToLowerInvariant().Trim();

                            if (_globalAudiences.ContainsKey(key))
                            {
                                // The compiled value holds the audience ID, not its name.
                                sharePointGroup = _globalAudiences[key].AudienceID;
                            }

                            if (sharePointGroup != Resource.StringValue_RpcNotUser)
                            {
                                if (remainingAudienceList.Contains(propertyValue))
                                {
                                    remainingAudienceList.Remove(propertyValue);
                                }

                                audienceList.Remove(propertyValue);

                                // Global audience IDs are joined with the multi-value separator,
                                // with no trailing separator.
                                if (string.IsNullOrEmpty(globalAudienceString))
                                {
                                    globalAudienceString = sharePointGroup.Trim();
                                }
                                else
                                {
                                    globalAudienceString = globalAudienceString + Resource.StringValue_RpcMultiValueSeparator + sharePointGroup.Trim();
                                }
                            }
                            else if (!remainingAudienceList.Contains(propertyValue))
                            {
                                remainingAudienceList.Add(propertyValue);
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_StringOperation, Resource.MessageLog_GlobalAudience, exception.Message);
            }
            #endregion -- Getting GlobalAudience --

            #region -- Resolving group --

            try
            {
                // Group resolution uses the updater, so it is skipped entirely when the updater is
                // missing or cannot update system metadata.
                if ((_x64updater != null) && (_x64updater.CanUpdateSystemMetadata))
                {
                    foreach (string propertyValue in audienceList.ToArray())
                    {
                        string group = Resource.StringValue_RpcNotUser;

                        if (propertyValue.Trim() != string.Empty)
                        {
                            // Any non-empty path counts as a match; an empty result sends the
                            // entry to the remaining list.
                            group = _x64updater.GetADsPath(propertyValue.Trim());

                            if (!string.IsNullOrEmpty(group))
                            {
                                if (group.StartsWith(Resource.StringValue_LDAP, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // Only when the path starts with the LDAP prefix (ignoring
                                    // case), the first seven characters are removed.
                                    group = group.Substring(7);
                                }

                                try
                                {
                                    // On major version 14 or higher, the trimmed original entry
                                    // replaces the directory path unless the distinguished-name
                                    // flag is set. If reading the version throws, this is logged
                                    // as an alert and the path from above is kept.
                                    if (_destinationList.DestinationRequestManager.SPVersion.SPMajorVersion >= 14)
                                    {
                                        if (!_useDistinuguisedNameForSecurityDistributionGroupInSP2010)
                                        {
                                            group = propertyValue.Trim();
                                        }
                                    }
                                }
                                catch (Exception exception)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Alert, Resource.MessageType_StringOperation, Resource.MessageLog_SPGroup, exception.Message);
                                }

                                if (remainingAudienceList.Contains(propertyValue))
                                {
                                    remainingAudienceList.Remove(propertyValue);
                                }

                                audienceList.Remove(propertyValue);

                                if (string.IsNullOrEmpty(logString))
                                {
                                    logString = group.Trim();
                                }
                                else
                                {
                                    // Groups are joined with the comma separator, unlike the
                                    // audience and user parts.
                                    logString = logString + Resource.StringValue_CommaSeparator + group.Trim();
                                }
                            }
                            else if (!remainingAudienceList.Contains(propertyValue))
                            {
                                remainingAudienceList.Add(propertyValue);
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_Help, Resource.MessageType_StringOperation, Resource.MessageLog_ResolveGroup, exception.Message);
            }
            #endregion -- Resolving group --

            // The result is built as globals + component separator + groups + component separator
            // + users, and both separators are always present. For example, one global audience
            // "g1", no groups and user "u1" gives "g1" + C + C + "u1" + sep.
            compiledValue = string.Empty;

            if (!string.IsNullOrEmpty(globalAudienceString))
            {
                compiledValue = compiledValue + globalAudienceString;
            }

            compiledValue = compiledValue + Resource.StringValue_RpcMultiValueComponentSeparator;

            if (!string.IsNullOrEmpty(logString))
            {
                compiledValue = compiledValue + logString;
            }

            compiledValue = compiledValue + Resource.StringValue_RpcMultiValueComponentSeparator;

            if (!string.IsNullOrEmpty(userString))
            {
                compiledValue = compiledValue + userString;
            }

            // Entries that matched nothing are returned in the order they were first added to the
            // remaining list.
            return string.Join(Resource.StringValue_AudienceSeparator, remainingAudienceList.ToArray());
        }

        /// <summary>
        /// Set the metadata value.
        /// </summary>
        internal string SetMetadataValueForBDC(SPRemoteObject remoteObject, SPField field, string value, out string compiledValue)
        {
            string fieldInternalName = null;
            string propertyFieldInternalName = null;

            SPRemoteObject actualRemoteObject = null;
            SPField actualField = null;

            compiledValue = string.Empty;

            string actualValue = string.Empty;
            string entityNameValue = string.Empty;
            string actualQueryValue = string.Empty;

            // The value is written to the field up to three times: first the raw or query part,
            // then the RPC internal form, and then, for each matching LOB entity column, the
            // column's value. Sibling fields mapped through the parent's hash columns are also set
            // along the way.
            try
            {
                actualRemoteObject = remoteObject;
                actualField = field;
                actualValue = value;

                // For LOB-style values, only the query part is written. With the colon format,
                // "Customer:42" writes "42", while a value without a colon is written whole.
                if (GetLobFilterAndQueryValue(value, out entityNameValue, out actualQueryValue))
                {
                    //Setting BDC Value

                    SetBusinessDataValue(actualRemoteObject, actualField.FieldInternalName, actualQueryValue);
                }
                else
                {
                    //Setting General Property

                    SetBusinessDataValue(actualRemoteObject, actualField.FieldInternalName, actualValue);
                }

                // The RPC internal form is built from the full original value. When it comes back
                // empty, the method stops after the first write and compiledValue stays empty.
                compiledValue = actualField.GetRpcInternalName(actualValue);

                if (!string.IsNullOrEmpty(compiledValue))
                {
                    actualValue = compiledValue;

                    fieldInternalName = actualField.WSPInternalName;

                    if (actualField.ParentField != null)
                    {
                        if (actualField.ParentField.FieldType == Pelvera.XPlica.Exporting.SharePoint.FieldType.Taxonomy)
                        {
                            // Under a taxonomy parent field, the write goes to the name derived by
                            // RpcText instead of WSPInternalName.
                            fieldInternalName = RpcText.GetRpcInternalName(actualField.WSPInternalName);
                        }
                    }

                    SetBusinessDataValue(actualRemoteObject, fieldInternalName, actualValue);

                    // Parses the original value again to get the entity name (the filter part). A
                    // value that does not parse leaves the entity name empty, which skips the
                    // entity lookup.
                    GetLobFilterAndQueryValue(value, out entityNameValue, out actualQueryValue);

                    if (!string.IsNullOrEmpty(entityNameValue))
                    {
                        // Fetches the source entity instances for that entity and query. Each
                        // instance's column values then drive the writes below.
                        EntityInstanceCollection entityColumns = actualField.GetLobPropertySourceValues(entityNameValue, actualQueryValue);

                        if (entityColumns != null)
                        {
                            foreach (EntityInstance entityInstance in entityColumns)
                            {
                                #region --Add Parent Value--

                                foreach (KeyValuePair<string, object> keyValuePair in entityInstance.FieldValues)
                                {
                                    // The column whose name matches ListChannelFieldName (ignoring
                                    // case) replaces both compiledValue and the field value, and a
                                    // null column value becomes "". When several instances have
                                    // this column, the last one wins.
                                    if (string.Equals(keyValuePair.Key, actualField.ListChannelFieldName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        compiledValue = keyValuePair.Value == null ? "" : keyValuePair.Value.ToString();

                                        //Check whether the property field is user supplied or not.
                                        if (typeof(SPDMSItem).Equals(actualRemoteObject.GetType()))
                                        {
                                            actualValue = compiledValue;
                                        }
                                        else if ((actualField.ParentField != null) && ((int)actualField.ParentField.DestinationRequestManager.RequestManager.ServerType > 2))
                                        {
                                            //Not a user supplied value
                                            actualValue = compiledValue;
                                        }
                                        else
                                        {
                                            //This is user supplied value.
                                            actualValue = Resource.StringValue_FormatValue + compiledValue;
                                        }

                                        SetBusinessDataValue(actualRemoteObject, actualField.FieldInternalName, actualValue);
                                    }

                                    #region --Added hashcolumn value

                                    // Column names are URL-encoded before the lookup, so keys in
                                    // ParentHashColumnCollection must be stored in encoded form.
                                    string encodedKey = System.Web.HttpUtility.UrlEncode(keyValuePair.Key);

                                    if (actualField.ParentHashColumnCollection.ContainsKey(encodedKey))
                                    {
                                        string setMetadataValue = string.Empty;
                                        string hashDestinationFieldInternalName = string.Empty;

                                        hashDestinationFieldInternalName = actualField.ParentHashColumnCollection[encodedKey];

                                        if (actualField.ParentField != null)
                                        {
                                            foreach (SPField parentSPField in actualField.ParentField.FieldCollection)
                                            {
                                                try
                                                {
                                                    // Looks for the first other field in the parent's
                                                    // collection whose internal name matches the mapped
                                                    // name (ignoring case). The break stops after that
                                                    // field is set.
                                                    if (!parentSPField.Equals(actualField) && String.Equals(hashDestinationFieldInternalName, parentSPField.FieldInternalName, StringComparison.InvariantCultureIgnoreCase)) //For Different field
                                                    {
                                                        if (typeof(TaxonomyMetadata).Equals(actualRemoteObject.GetType()))
                                                        {
                                                            SetMetadata(actualRemoteObject, parentSPField, keyValuePair.Value == null ? "" : keyValuePair.Value.ToString(), out setMetadataValue);
                                                        }
                                                        else
                                                        {
                                                            SetMetadata(actualRemoteObject, parentSPField, keyValuePair.Value == null ? "" : keyValuePair.Value.ToString(), out setMetadataValue);
                                                        }

                                                        break;
                                                    }
                                                }
                                                catch (Exception exception)
                                                {
                                                    // A failure on one sibling field is logged, and the
                                                    // loop goes on with the rest.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_BDC, Resource.MessageType_ResolvePropertyField, Resource.MessageLog_ResolveAndSetControlValue, exception.Message);
                                                }
                                            }
                                        }
                                    }

                                    #endregion --Added hashcolumn value
                                }

                                #endregion --Add Parent Value--
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Any failure in the steps above is logged. Values written before the failure stay
                // on the remote object, and compiledValue keeps its last assigned value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_BDC, Resource.MessageType_ResolvePropertyField, exception.Message);
            }

            return propertyFieldInternalName;
        }

        /// <summary>
        /// Sets the business data value.
        /// </summary>
        internal void SetBusinessDataValue(SPRemoteObject remoteObject, string internalName, string compiledValue)
        {
            // Compares exact runtime types, so subclasses of these three types and any other
            // SPRemoteObject are not written to at all. A null remoteObject throws, since this
            // method has no catch.
            if (typeof(TaxonomyMetadata).Equals(remoteObject.GetType()))
            {
                (remoteObject as TaxonomyMetadata).SetValue(internalName, compiledValue);
            }
            else if (typeof(SPFolderItem).Equals(remoteObject.GetType()))
            {
                (remoteObject as SPFolderItem).SetValue(internalName, compiledValue);
            }
            else if (typeof(SPDMSItem).Equals(remoteObject.GetType()))
            {
                (remoteObject as SPDMSItem).SetValue(internalName, compiledValue);
            }
        }

        /// <summary>
        /// Supports two formats. The first is a LOBFilter prefix followed by a LOBQuery marker,
        /// where the last occurrence of the marker is used. The second is "filter:query", split at
        /// the first colon. It returns true only when a split succeeded, and both outs are empty
        /// otherwise. A null content throws from the check below, because that check sits outside
        /// the try blocks.
        /// </summary>
        internal static bool GetLobFilterAndQueryValue(string content, out string filter, out string queryValue)
        {
            bool _isLob = false;

            filter = string.Empty;
            queryValue = string.Empty;

            if (content.StartsWith(Resource.StringValue_LOBFilter, StringComparison.InvariantCultureIgnoreCase) && content.LastIndexOf(Resource.StringValue_LOBQuery, StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                //new strategy for the LOB resolving.
                try
                {
                    int indexOfQuery = content.LastIndexOf(Resource.StringValue_LOBQuery, StringComparison.InvariantCultureIgnoreCase);

                    // Both offsets are a fixed 7, so the query starts seven characters past the
                    // marker and the filter starts seven characters into the content.
                    queryValue = content.Substring(indexOfQuery + 7);

                    // When the marker sits before index 7, the length here is negative and
                    // Substring throws. The throw is logged and the method returns false, but
                    // queryValue already holds the text set above.
                    filter = content.Substring(7, indexOfQuery - 7);

                    _isLob = true;
                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_LOB, Resource.MessageType_SplitLCValue, Resource.MessageLog_SplittingEntityFilter, exception.Message);
                }
            }
            else
            {
                //old strategy for the LOB resolving.
                try
                {
                    // Old format: "Customer:42" gives filter "Customer", query "42" and true. A
                    // value with no colon, such as "42", gives false and two empty outs.
                    int seperatorIndex = content.IndexOf(':');

                    if (seperatorIndex > -1)
                    {
                        filter = content.Substring(0, seperatorIndex);

                        queryValue = content.Substring(seperatorIndex + 1);

                        _isLob = true;
                    }
                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_LOB, Resource.MessageType_SplitLCValue, Resource.MessageLog_SplittingEntity, exception.Message);
                }
            }

            return _isLob;
        }

        /// <summary>
        /// Returns a status message, which is empty on success, on a cache hit, or for null or
        /// blank content. compiledValue carries the encoded property key and details carries the
        /// lookup result. Blank content leaves both at their defaults.
        /// </summary>
        internal string GetPropertyIDCompiledValue(SPField field, string content, out string compiledValue, out LobSystemDetails details)
        {
            string resultStatus = string.Empty;
            string filter;
            string queryValue;
            LobIDCache cacheValue = null;

            compiledValue = string.Empty;
            details = null;

            try
            {
                if ((content != null) && (content.Trim() != string.Empty))
                {
                    if ((_x64updater != null) && (_x64updater.CanUpdateSystemMetadata))
                    {
                        #region --Check cache--

                        // The cache is keyed by server, list, field and the exact content string,
                        // including case and whitespace, so "A:1" and "a:1" are looked up
                        // separately. Only successful lookups are cached, so failures are retried
                        // every time.
                        string cacheKey = _destinationList.DestinationRequestManager.DestinationServerName0 + "\n" + _destinationList.ListID.ToString() + "\n" + field.FieldInternalName + "\n" + content;
                        // On a hit, both outputs come from the cache, the hit is logged, and no
                        // lookup is made.
                        if ((_lobIDCacheHandler != null) && _lobIDCacheHandler.ContainsKey(cacheKey))
                        {
                            cacheValue = _lobIDCacheHandler[cacheKey];

                            compiledValue = cacheValue.CompiledValue;
                            details = cacheValue.Details;

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_LOB, Resource.MessageType_GetPropertyID, Resource.MessageLog_YesLCDataFound, content);
                        }

                        #endregion --Check cache--
                        else
                        {
                            // Content with a colon is split into filter and query for the two-part
                            // lookup. Content that fails to split is reported back without any
                            // lookup. Content without a colon is passed whole to the single-value
                            // overload.
                            if (content.IndexOf(':') >= 0)
                            {
                                if (GetLobFilterAndQueryValue(content, out filter, out queryValue))
                                {
                                    details = _x64updater.GetPropertyID(_destinationList.DestinationRequestManager.DestinationServerName0, _destinationList.ListID.ToString(), field.FieldInternalName, filter, queryValue, out resultStatus);
                                }
                                else
                                {
                                    resultStatus = Resource.MessageLog_LCSplittedFailed + field.FieldTitle + Resource.MessageLog_LCFormat;
                                }
                            }
                            else
                            {
                                details = _x64updater.GetPropertyID(_destinationList.DestinationRequestManager.DestinationServerName0, _destinationList.ListID.ToString(), field.FieldInternalName, content, out resultStatus);
                            }

                            if (details != null)
                            {
                                compiledValue = details.EncodedPropertyFieldKey;

                                // The cache is created the first time a lookup succeeds.
                                if (_lobIDCacheHandler == null)
                                {
                                    _lobIDCacheHandler = new Dictionary<string, LobIDCache>();
                                }

                                if ((_lobIDCacheHandler != null) && (!_lobIDCacheHandler.ContainsKey(cacheKey)))
                                {
                                    _lobIDCacheHandler.Add(cacheKey, new LobIDCache(compiledValue, details));
                                }
                            }
                            else
                            {
                                // The failure message wraps the status text returned by the
                                // updater.
                                resultStatus = Resource.MessageLog_LCMatchAndEncodingFailed + field.FieldTitle + Resource.StringValue_ResultStatus + resultStatus + Resource.StringValue_ResultStatusClose;
                            }
                        }
                    }
                    else
                    {
                        // Without a usable updater, no lookup is tried, and the status names the
                        // field.
                        resultStatus = Resource.MessageLog_1894WebSVCError + field.FieldTitle + Resource.MessageLog_LCFormat;
                    }
                }
            }
            catch (Exception exception)
            {
                // On an exception, compiledValue is cleared, but details keeps whatever the lookup
                // had already returned.
                compiledValue = string.Empty;

                resultStatus = exception.Message;

                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_BDC, Resource.MessageType_GetPropertyID, Resource.MessageLog_YesEntityDataFound, exception.Message);
            }

            return resultStatus;
        }

        /// <summary>
        /// Returns an empty string when the updater is missing, cannot update system metadata, or
        /// throws.
        /// </summary>
        internal string GetEncodedPropertyID(string propertyID)
        {
            string encodedName = string.Empty;

            try
            {
                if ((_x64updater != null) && _x64updater.CanUpdateSystemMetadata)
                {
                    encodedName = _x64updater.GetEncodedPropertyID(propertyID);
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_BDC, Resource.MessageType_SplitPropertyID, Resource.MessageLog_UseridentitytypeERR, exception.Message);
            }

            return encodedName;
        }

        /// <summary>
        /// Each call creates its own resolver, aimed at the destination server plus the
        /// resolve-handler path and using the destination network credential. It returns the
        /// matched identifier value, or an empty string when there is no match or the call throws.
        /// </summary>
        internal string Resolve(SPField field, string fieldName, string queryValue)
        {
            BDCFieldsResolver resolver = null;
            ResolveResult resolveResult = null;

            string primaryColumnValue = string.Empty;

            try
            {
                resolver = new BDCFieldsResolver();

                resolver.Url = _destinationList.DestinationRequestManager.DestinationServerName0 + Resource.StringValue_UploadFileResolveHandler;
                resolver.Credentials = _destinationList.DestinationRequestManager.RequestManager.DestinationNetworkCredential;

                resolveResult = resolver.Resolve(field.LobNamespace, field.LobEntityName, queryValue, fieldName);

                // A multiple match is accepted as well, using whatever single identifier the
                // result carries.
                if ((resolveResult.Status == ResolveStatus.UniqueMatch) || (resolveResult.Status == ResolveStatus.MultipleMatch))
                {
                    primaryColumnValue = resolveResult.Identifier.Value;
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.MessageCategory_BDC, Resource.MessageType_ResolveLCAndMetadata, exception.Message);
            }
            finally
            {
                // The resolver is disposed even when the call throws.
                if (resolver != null)
                {
                    resolver.Dispose();
                    resolver = null;
                }
            }

            return primaryColumnValue;
        }

        /// <summary>
        /// Uses the same exact-type dispatch as SetBusinessDataValue: any other runtime type is not
        /// written to, and a null remoteObject throws.
        /// </summary>
        internal void SetTaxonomyValue(SPRemoteObject remoteObject, string internalName, string compiledValue)
        {
            if (typeof(TaxonomyMetadata).Equals(remoteObject.GetType()))
            {
                (remoteObject as TaxonomyMetadata).SetValue(internalName, compiledValue);
            }
            else if (typeof(SPFolderItem).Equals(remoteObject.GetType()))
            {
                (remoteObject as SPFolderItem).SetValue(internalName, compiledValue);
            }
            else if (typeof(SPDMSItem).Equals(remoteObject.GetType()))
            {
                (remoteObject as SPDMSItem).SetValue(internalName, compiledValue);
            }
        }

        #endregion --Solid DNA Method--
    }
}
