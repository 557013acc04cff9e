/*
 * Builds the list of field values that an imported file or folder is written with: one FieldValues
 * entry per mapped column, holding the column's display and internal names, a message string
 * (MetadataValue) and the compiled value (FieldValue). AssignCustomFieldsValue runs
 * AssignMetadataValues once for each mapped column group and AssignExternalMetadataValues for
 * external columns, then joins their results. AssignDefaultFieldsValue fills the fixed system
 * fields in a set order. Column values are converted by SetMetadataValue; when that yields a
 * message, AssignMetadataValues retries with the column's default value and then with user or
 * domain remapping, and treats an empty message as success. The remapping reads the instance
 * fields _userMappingValues, _doaminMappingValues, _ntfsAttributeReader and _taskSettings, and
 * AssignCustomFieldsValue reads _mappingSettings.
 */
using Microsoft.SharePoint.Client;
using Pelvera.DMS;
using Pelvera.Dockit.Importing.Model;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.ManagedObjects;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Text;
using Pelvera.Dockit.Importing.Utilities;
using Pelvera.Dockit.Importing.SharePointObjectManagement;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Dockit.Importing.Repository;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Database;
using Pelvera.Windows.Application.Logging;
using System.Threading.Tasks;
using Pelvera.Dockit.Importing.Common;
using AppResources = Pelvera.Dockit.Importing.Properties.Resources;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Represents the TaskRunner entity
    /// </summary>
    /// <remarks>TaskRunner provides members to process Task specified task settings</remarks>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Private Methods

        /// <summary>
        /// Assigns the external metadata values.
        /// </summary>
        /// <param name="ometadataValues">The ometadata values.</param>
        /// <param name="olist">The olist.</param>
        /// <param name="remoteDetails">The remote details.</param>
        /// <param name="oparentFolder">The oparent folder.</param>
        /// <param name="contentTypeDetails">The content type details.</param>
        /// <param name="columnsDetails">The columns details.</param>
        /// <returns></returns>
        private IEnumerable<FieldValues> AssignExternalMetadataValues(Dictionary<string, object> ometadataValues,
            ListDetails olist, RemoteObjectDetails remoteDetails, RemoteFolder oparentFolder,
            ContentTypes contentTypeDetails, Dictionary<DataColumn, Fields> columnsDetails)
        {
            // Returns null when the metadata dictionary is null or there are no columns;
            // AssignCustomFieldsValue skips null results. The arguments are copied into these
            // locals before use.
            List<FieldValues> metadataValues = null;
            ListDetails listDetails = null;
            Dictionary<string, object> metadata = null;
            RemoteObjectDetails remoteObjectDetails = null;
            ContentTypes objContentTypeDetails = null;
            RemoteFolder folderDetails = null;
            Dictionary<DataColumn, Fields> columnDetails = null;

            Dictionary<string, string> folderMetadataValue = new Dictionary<string, string>();
            try
            {
                folderMetadataValue = new Dictionary<string, string>();
                listDetails = olist;
                metadata = ometadataValues;
                remoteObjectDetails = remoteDetails;
                folderDetails = oparentFolder;
                objContentTypeDetails = contentTypeDetails;
                columnDetails = columnsDetails;

                if (metadata != null)
                {
                    // These are the parent folder's default values, keyed by internal name; a
                    // column found here is exempt from the mandatory check below. This is only
                    // fetched when metadata is non-null, and a failure here is caught by the outer
                    // handler, so the method returns null.
                    folderMetadataValue = listDetails.GetAllDefaultFoldersMetadataValue(folderDetails);

                    if (columnDetails != null && columnDetails.Count > 0)
                    {
                        // The list exists only when there are columns, so a call with no columns
                        // also returns null.
                        metadataValues = new List<FieldValues>();
                        foreach (Fields columnDetail in columnDetails.Values)
                        {
                            // Each column starts with an empty value, message and compiled value,
                            // so nothing carries over from the previous column; the metadata
                            // dictionary itself is shared, not copied.
                            Dictionary<string, object> objMetadata = metadata; FieldValues fieldvalues = new FieldValues();
                            string value = string.Empty, finalValue = string.Empty, taxDefaultValue = string.Empty, metadataValue = string.Empty;
                            try
                            {
                                fieldvalues.FieldName = columnDetail.GetDisplayName();
                                fieldvalues.FieldInternalName = columnDetail.GetInternalName();
                                if (objMetadata != null && objMetadata.Count > 0)
                                {
                                    // Lookup uses the display name lowercased, so a key stored
                                    // with other casing matches only if the dictionary's comparer
                                    // ignores case. An empty dictionary skips this block: the
                                    // value stays empty and no not-mapped message is written.
                                    if (objMetadata.ContainsKey(columnDetail.GetDisplayName().ToLower()))
                                    {
                                        // A null entry in the dictionary makes ToString throw; the
                                        // per-column handler below then turns that into the
                                        // column's message.
                                        value = objMetadata[columnDetail.GetDisplayName().ToLower()].ToString().Trim();
                                    }
                                    else
                                    {
                                        // An unmatched column gets a message of the form
                                        // Constants.LeftParanthesis, display name,
                                        // Constants.RightParanthesis and the ColumnNotMapped text.
                                        // SetMetadataValue still runs on the empty value, so its
                                        // own message can be appended after it.
                                        finalValue = Constants.LeftParanthesis +
                                                    columnDetail.GetDisplayName() +
                                                    Constants.RightParanthesis +
                                                    AppResources.ColumnNotMapped;
                                        value = string.Empty;
                                    }
                                }

                                // Any message from SetMetadataValue is joined to an existing
                                // message with Constants.SemiColon. For example, "(Title)" plus
                                // the not-mapped text and a conversion message "X" become that
                                // text, then SemiColon, then "X".
                                if (!string.IsNullOrEmpty(finalValue))
                                {
                                    finalValue = finalValue +
                                        Constants.SemiColon +
                                        SetMetadataValue(remoteObjectDetails,
                                            columnDetail,
                                            value,
                                            out metadataValue);
                                }
                                else
                                {
                                    finalValue = SetMetadataValue(remoteObjectDetails,
                                            columnDetail,
                                            value,
                                            out metadataValue);
                                }

                                // The mandatory check is reached when there is already a message,
                                // or when the compiled value is empty once
                                // Constants.LeftParanthesis characters are removed and it is
                                // trimmed.
                                if (!string.IsNullOrEmpty(finalValue) ||
                                    string.IsNullOrEmpty(metadataValue.Replace(Constants.LeftParanthesis, string.Empty).Trim()))
                                {
                                    // With a content type, only columns listed in its FieldNames
                                    // are checked; without one, every column is checked.
                                    if (objContentTypeDetails == null ||
                                        objContentTypeDetails.FieldNames.Contains(columnDetail.GetInternalName()))
                                    {
                                        // A column that is in the content type counts as
                                        // mandatory. Without a content type, the column's own
                                        // mandatory status decides.
                                        bool IsColumMandatory = objContentTypeDetails == null ? columnDetail.GetMandatoryStatus() : true;
                                        bool IsFileMetadata = folderMetadataValue.ContainsKey(columnDetail.GetInternalName());

                                        // This compares exact runtime types, so a subclass of
                                        // RemoteFolder is not counted. A folder imported without a
                                        // content type is never failed for missing mandatory
                                        // values.
                                        bool IsExRemoteObject = typeof(RemoteFolder).Equals(remoteObjectDetails.GetType()) && objContentTypeDetails == null;

                                        // The column fails only when all five hold: it is
                                        // mandatory, it has no SharePoint default, the folder has
                                        // no default for it, the compiled value is empty, and the
                                        // object is not a folder imported without a content type.
                                        if (IsColumMandatory &&
                                            columnDetail.GetSPDefaultValue() == string.Empty &&
                                            !IsFileMetadata &&
                                            metadataValue.Replace(Constants.LeftParanthesis, string.Empty).Trim() == string.Empty && (!IsExRemoteObject))
                                        {
                                            // The separator is only added when a message already
                                            // exists, so the mandatory text never starts with
                                            // Constants.SemiColon.
                                            if (string.IsNullOrEmpty(finalValue))
                                            {
                                                finalValue += Constants.LeftParanthesis +
                                                columnDetail.GetDisplayName() +
                                                Constants.RightParanthesisWithHyphen +
                                                AppResources.MandatoryColumnException;
                                            }
                                            else
                                            {
                                                finalValue += Constants.SemiColon +
                                                Constants.LeftParanthesis +
                                                columnDetail.GetDisplayName() +
                                                Constants.RightParanthesisWithHyphen +
                                                AppResources.MandatoryColumnException;
                                            }

                                            // IsColumMandatory is always true at this point, so
                                            // the flag is set to true.
                                            fieldvalues.IsMandatoryFailed = IsColumMandatory;
                                        }
                                    }
                                }
                            }
                            catch (Exception exFields)
                            {
                                // The exception text replaces any message built so far.
                                // metadataValue keeps whatever was assigned before the failure,
                                // and the column is still added to the result.
                                finalValue = exFields.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName,
                                    AppResources.ExternalMetadataValueOtherExMessage,
                                    columnDetail.GetDisplayName(),
                                    exFields.Message
                                    );
                            }

                            // MetadataValue carries the message, where empty means success, and
                            // FieldValue carries the compiled value.
                            fieldvalues.MetadataValue = finalValue;
                            fieldvalues.FieldValue = metadataValue;

                            metadataValues.Add(fieldvalues);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure outside the per-column handler returns the list as filled so far, or
                // null if it was not yet created.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName, AppResources.ExternalMetadataValueOtherExMessage, ex.Message);
            }

            return metadataValues;
        }

        /// <summary>
        /// Assigns the metadata values.
        /// </summary>
        /// <param name="ometadataValues">The ometadata values.</param>
        /// <param name="olist">The olist.</param>
        /// <param name="remoteDetails">The remote details.</param>
        /// <param name="oparentFolder">The oparent folder.</param>
        /// <param name="contentTypeDetails">The content type details.</param>
        /// <param name="columnsDetails">The columns details.</param>
        /// <returns></returns>
        private IEnumerable<FieldValues> AssignMetadataValues(Dictionary<string, object> ometadataValues,
            ListDetails olist, RemoteObjectDetails remoteDetails, RemoteFolder oparentFolder,
            ContentTypes contentTypeDetails, Dictionary<MappingColumns, Fields> columnsDetails, string absolutePath = "")
        {
            // This follows the same per-column steps as AssignExternalMetadataValues, but the
            // value comes from the MappingColumns key, and failed columns get two retries: the
            // mapping's default value, then user or domain remapping for user columns.
            List<FieldValues> metadataValues = null;
            Dictionary<string, object> metadata = null;
            RemoteObjectDetails remoteObjectDetails = null;
            ContentTypes objContentTypeDetails = null;
            Dictionary<MappingColumns, Fields> columnDetails = null;
            string absPath = string.Empty;
            ListDetails listDetails = null;
            RemoteFolder folderDetails = null;
            Dictionary<string, string> folderMetadataValue = new Dictionary<string, string>();
            try
            {
                folderMetadataValue = new Dictionary<string, string>();
                listDetails = olist;
                metadata = ometadataValues;
                remoteObjectDetails = remoteDetails;
                folderDetails = oparentFolder;
                objContentTypeDetails = contentTypeDetails;
                columnDetails = columnsDetails;
                absPath = absolutePath;
                // Unlike the external variant, this runs even when metadata is null, so a failing
                // lookup here ends the whole call with a null result.
                folderMetadataValue = listDetails.GetAllDefaultFoldersMetadataValue(folderDetails);


                if (columnDetails != null && columnDetails.Count > 0)
                {
                    metadataValues = new List<FieldValues>();
                    foreach (KeyValuePair<MappingColumns, Fields> keyValue in columnDetails)
                    {
                        Dictionary<string, object> objMetadata = metadata; FieldValues fieldvalues = new FieldValues();
                        MappingColumns mappingColumn = keyValue.Key;
                        Fields columnDetail = keyValue.Value;
                        string value = string.Empty, finalValue = string.Empty, taxDefaultValue = string.Empty, metadataValue = string.Empty;
                        try
                        {
                            fieldvalues.FieldName = columnDetail.GetDisplayName();
                            fieldvalues.FieldInternalName = columnDetail.GetInternalName();
                            // The mapping's DefaultValue is kept as the first fallback for a
                            // column whose conversion produces a message.
                            taxDefaultValue = mappingColumn.DefaultValue;
                            // GetMetadataValue resolves the source value for this mapping from the
                            // metadata and path, and returns any initial message through
                            // finalValue.
                            value = this.GetMetadataValue(mappingColumn, objMetadata, absPath, out finalValue);
                            if (!string.IsNullOrEmpty(finalValue))
                            {
                                finalValue = finalValue +
                                    Constants.SemiColon +
                                    SetMetadataValue(remoteObjectDetails,
                                        columnDetail,
                                        value,
                                        out metadataValue);
                            }
                            else
                            {
                                finalValue = SetMetadataValue(remoteObjectDetails,
                                        columnDetail,
                                        value,
                                        out metadataValue);
                            }
                            // This is the same mandatory gate and message format as in
                            // AssignExternalMetadataValues.
                            if (!string.IsNullOrEmpty(finalValue) ||
                                string.IsNullOrEmpty(metadataValue.Replace(Constants.LeftParanthesis, string.Empty).Trim()))
                            {
                                if (objContentTypeDetails == null ||
                                    objContentTypeDetails.FieldNames.Contains(columnDetail.GetInternalName()))
                                {
                                    bool IsColumMandatory = objContentTypeDetails == null ? columnDetail.GetMandatoryStatus() : true;

                                    bool IsFileMetadata = folderMetadataValue.ContainsKey(columnDetail.GetInternalName());

                                    bool IsExRemoteObject = typeof(RemoteFolder).Equals(remoteObjectDetails.GetType()) && objContentTypeDetails == null;

                                    if (IsColumMandatory &&
                                        columnDetail.GetSPDefaultValue() == string.Empty &&
                                        !IsFileMetadata &&
                                        metadataValue.Replace(Constants.LeftParanthesis, string.Empty).Trim() == string.Empty && (!IsExRemoteObject))
                                    {
                                        if (string.IsNullOrEmpty(finalValue))
                                        {
                                            finalValue += Constants.LeftParanthesis +
                                            columnDetail.GetDisplayName() +
                                            Constants.RightParanthesisWithHyphen +
                                            AppResources.MandatoryColumnException;
                                        }
                                        else
                                        {
                                            finalValue += Constants.SemiColon +
                                            Constants.LeftParanthesis +
                                            columnDetail.GetDisplayName() +
                                            Constants.RightParanthesisWithHyphen +
                                            AppResources.MandatoryColumnException;
                                        }

                                        fieldvalues.IsMandatoryFailed = IsColumMandatory;
                                    }
                                }
                            }

                            // Retries run only for columns that ended with a message, whether from
                            // mapping, conversion or the mandatory check.
                            if (!string.IsNullOrEmpty(finalValue))
                            {
                                // A default equal to Constants.NA, in any casing, or an empty
                                // default means there is no fallback.
                                if (!string.IsNullOrEmpty(taxDefaultValue) &&
                                         !string.Equals(taxDefaultValue, Constants.NA, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // The default is converted like a normal value. The compiled
                                    // value it produces replaces metadataValue even when this
                                    // conversion also fails.
                                    string TaxonomyDefaultValue = this.AssignAlternateValue(
                                        remoteObjectDetails,
                                       columnDetail,
                                       listDetails,
                                       taxDefaultValue,
                                       out metadataValue);

                                    // An empty result means the default was accepted: the message
                                    // is cleared, along with any mandatory failure. Otherwise the
                                    // default's own message replaces the earlier one.
                                    if (string.IsNullOrEmpty(TaxonomyDefaultValue))
                                    {
                                        finalValue = string.Empty;
                                        fieldvalues.IsMandatoryFailed = false;
                                    }
                                    else
                                    {
                                        finalValue = TaxonomyDefaultValue;
                                    }
                                }
                                if (!string.IsNullOrEmpty(finalValue))
                                {
                                    // Only User and UserMulti columns that still have a message
                                    // are remapped.
                                    if (columnDetail.GetMappingType() == Constants.FieldDataTypeUser ||
                                        columnDetail.GetMappingType() == Constants.FieldDataTypeUserMulti)
                                    {
                                        // Remapping runs only when a user or domain template name
                                        // is configured in the task's permission mapping options.
                                        if (!string.IsNullOrEmpty(_taskSettings.PermissionsMappingOptions.UserTemplateName) ||
                                            !string.IsNullOrEmpty(_taskSettings.PermissionsMappingOptions.DomainTemplateName))
                                        {
                                            // This remaps the original source value, not the
                                            // default. metadataValue is overwritten by its
                                            // compiled value whether or not remapping succeeds.
                                            if (string.IsNullOrEmpty(this.AssignMappingValue(
                                                remoteObjectDetails,
                                               columnDetail,
                                               listDetails,
                                               value, out metadataValue)))
                                            {
                                                // Successful remapping clears the message and the
                                                // mandatory flag; a non-empty result leaves the
                                                // earlier message in place.
                                                finalValue = string.Empty;
                                                fieldvalues.IsMandatoryFailed = false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception exFields)
                        {
                            // The exception text becomes the column's message, and the log records
                            // the mapping data type, the column name and the path.
                            finalValue = exFields.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName,
                                AppResources.ColumnAssignMetadataUnableAssignValue,
                                mappingColumn.dataType,
                                columnDetail.GetDisplayName(),
                                absPath,
                                exFields.Message
                                );
                        }

                        fieldvalues.MetadataValue = finalValue;
                        fieldvalues.FieldValue = metadataValue;

                        metadataValues.Add(fieldvalues);
                    }
                }
            }
            catch (Exception ex)
            {
                // As in the external variant, the list filled so far (or null) is returned after
                // logging.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName, AppResources.ColumnAssignMetadataOtherException, absPath, ex.Message);
            }

            return metadataValues;
        }

        /// <summary>
        /// Updates the choice fields.
        /// </summary>
        /// <param name="fieldsDetails">The fields details.</param>
        /// <param name="choiceFields">The choice fields.</param>
        /// <returns></returns>
        private Dictionary<Fields, StringCollection> UpdateChoiceFields(List<FieldValues> fieldsDetails,
          Dictionary<Fields, StringCollection> choiceFields)
        {
            // For each choice field, the values assigned to that field are added to its
            // StringCollection of choices when Fields.IsMatch reports no match.
            Dictionary<Fields, StringCollection> retChoiceFields = null;
            try
            {
                retChoiceFields = new Dictionary<Fields, StringCollection>();
                foreach (KeyValuePair<Fields, StringCollection> choiceFieldDetails in choiceFields)
                {
                    string choiceFieldMetadataValue = string.Empty;
                    StringCollection metadataValue = choiceFieldDetails.Value;
                    Fields fieldDetails = choiceFieldDetails.Key;
                    string[] metadataValues = null;

                    // Match on display name with an ordinal, case-sensitive comparison; only the
                    // first match is used. The Cast is a no-op on a List<FieldValues>.
                    IEnumerable<FieldValues> isExists = fieldsDetails.Cast<FieldValues>()
                    .Where(fieldDetails2 => string.Equals(fieldDetails2.FieldName, fieldDetails.GetDisplayName()));

                    if (isExists.Count() > 0)
                    {
                        // A null FieldValue on the matched entry throws here. The outer handler
                        // then logs it and stops processing the remaining choice fields.
                        choiceFieldMetadataValue = isExists.First().FieldValue.ToString();
                    }

                    // A value that both starts and ends with Constants.LeftParanthesis is taken as
                    // an RPC multi-value string; anything else is split on
                    // Constants.SemiColonDelimiter.
                    if (choiceFieldMetadataValue.StartsWith(Constants.LeftParanthesis) && choiceFieldMetadataValue.EndsWith(Constants.LeftParanthesis))
                    {
                        metadataValues = RpcText.SplitRpcMultiValueString(choiceFieldMetadataValue);
                    }
                    else
                    {
                        // When no field matched, the empty string splits into one empty element,
                        // which is still passed to IsMatch.
                        metadataValues = choiceFieldMetadataValue.Split(Constants.SemiColonDelimiter);
                    }
                    foreach (var value in metadataValues)
                    {
                        string newValue = string.Empty;
                        // IsMatch reports through newValue what to add; the trimmed result is
                        // added to the collection taken from choiceFields, so the caller's
                        // collection changes in place.
                        if (!Fields.IsMatch(metadataValue, value, ref newValue))
                            metadataValue.Add(newValue.Trim());
                    }
                    metadataValues = null;
                    // retChoiceFields holds the same collection instances as choiceFields.
                    retChoiceFields.Add(fieldDetails, metadataValue);
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName, AppResources.UpdateChoiceField, e.Message);
            }

            // The argument dictionary is returned; because its collections were extended in place,
            // the additions are visible through it, including after a partial failure.
            return choiceFields;
        }

        /// <summary>
        /// Assigns the alternate value.
        /// </summary>
        /// <param name="remoteObjectDetails">The remote object details.</param>
        /// <param name="fieldDetails">The field details.</param>
        /// <param name="listDetails">The list details.</param>
        /// <param name="metadata">The metadata.</param>
        /// <param name="compiledMetadataValue">The compiled metadata value.</param>
        /// <returns></returns>
        private string AssignAlternateValue(RemoteObjectDetails remoteObjectDetails,
            Fields fieldDetails,
            ListDetails listDetails,
            string metadata,
            out string compiledMetadataValue)
        {
            // Converts the given string with SetMetadataValue against the remote object and field.
            // The return value is the conversion message, where empty means success; on an
            // exception it is the exception text, so callers see a failure.
            string retValue = string.Empty;
            string objectFieldDefaultValueguid = string.Empty;
            RemoteObjectDetails objRemoteObjectDetails = null;
            Fields objFieldDetails = null;
            string objMetadata = string.Empty;
            // The out value starts empty, so an early failure leaves the caller with an empty
            // compiled value.
            compiledMetadataValue = string.Empty;
            try
            {
                objRemoteObjectDetails = remoteObjectDetails;
                objFieldDetails = fieldDetails;
                objMetadata = metadata;
                retValue = this.SetMetadataValue(
                    objRemoteObjectDetails,
                    objFieldDetails,
                    objMetadata, out compiledMetadataValue);
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName,
                    AppResources.AlternateMetadataOtherException, e.Message);
                retValue = e.Message;
            }

            return retValue;
        }

        /// <summary>
        /// Assigns the mapping value.
        /// </summary>
        /// <param name="remoteObjectDetails">The remote object details.</param>
        /// <param name="fieldDetails">The field details.</param>
        /// <param name="listDetails">The list details.</param>
        /// <param name="metadata">The metadata.</param>
        /// <param name="compiledMetadataValue">The compiled metadata value.</param>
        /// <returns></returns>
        private string AssignMappingValue(RemoteObjectDetails remoteObjectDetails,
            Fields fieldDetails,
            ListDetails listDetails,
            string metadata,
            out string compiledMetadataValue)
        {
            // Rewrites each semicolon-separated user value through the user mappings, or through
            // the domain mappings when the user lookup fails. It then rejoins the values and
            // converts the result with SetMetadataValue. Returns the conversion message,
            // Constants.NotMapped when the joined value is empty, or the exception text.
            string retValue = string.Empty;
            RemoteObjectDetails objRemoteObjectDetails = null;
            Fields objFieldDetails = null;
            ListDetails objListDetails = null;
            string objMetadata = string.Empty;
            compiledMetadataValue = string.Empty;
            try
            {
                objRemoteObjectDetails = remoteObjectDetails;
                objFieldDetails = fieldDetails;
                objListDetails = listDetails;
                objMetadata = metadata;
                string[] values = objMetadata.Split(Constants.SemiColonDelimiter);
                string formatterValue = string.Empty;
                string metadataUserID = string.Empty;
                StringBuilder userValue = new StringBuilder();
                string strDomainuser = string.Empty;
                // Set once before the loop. When there are no user mappings it stays NotMapped for
                // every value, so the domain mappings are always tried.
                string spUserID = Constants.NotMapped;
                string retUserValues = string.Empty;
                foreach (string val in values)
                {
                    if (_userMappingValues != null && _userMappingValues.Count > 0)
                    {
                        // formatterValue is reset to the raw value for each rule, so the value
                        // passes through unchanged when no rule matches.
                        foreach (MappingUsers user in _userMappingValues)
                        {
                            formatterValue = val;
                            // A source containing both Constants.AtRate and
                            // Constants.HyphenWithPercent is a pattern rule. The first such rule
                            // ends the search and GetFormattedValue produces the value, even if a
                            // later exact rule would also match.
                            if (user.Source.Contains(Constants.AtRate) && user.Source.Contains(Constants.HyphenWithPercent))
                            {
                                formatterValue = this.GetFormattedValue(val, user.Source, user.Destination);
                                break;
                            }
                            else
                            {
                                // Exact rules compare trimmed values with invariant-culture,
                                // case-insensitive matching; the first match wins.
                                if (string.Equals(user.Source.Trim(), val.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    formatterValue = user.Destination;
                                    break;
                                }
                            }
                        }
                        // The login name is resolved in the list's parent web. The result is
                        // compared below with Constants.NotMapped and Constants.NoUserFound to
                        // decide on the domain fallback.
                        spUserID = objListDetails.GetParentWeb().GetUserID(formatterValue,
                            UserIDQueryType.UserLoginName,
                            ref metadataUserID);
                    }

                    if (spUserID == Constants.NotMapped || spUserID == Constants.NoUserFound)
                    {
                        if (_doaminMappingValues != null && _doaminMappingValues.Count > 0)
                        {
                            List<MappingDomains> domainMappingValues = _doaminMappingValues;
                            // The domain and the user name are split out of the original value,
                            // not the user-mapped one, and formatterValue goes back to the raw
                            // value.
                            string userDomain = _ntfsAttributeReader.GetUserDomain(val);
                            string userName = _ntfsAttributeReader.GetUserName(val);
                            formatterValue = val;
                            foreach (var domain in domainMappingValues)
                            {
                                // One mapping can list several source domains, separated by
                                // commas.
                                var sourceDomains = domain.Source.Split(',');
                                foreach (var sourceDomain in sourceDomains)
                                {
                                    if (string.Equals(sourceDomain.Trim(), userDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A destination containing '.' builds userName,
                                        // EmailSeperator, destination; otherwise it builds
                                        // destination, DomainSeperator, userName. For example,
                                        // user u with destination a.b gives u, EmailSeperator,
                                        // a.b.
                                        if (domain.Destination.Contains('.') == true)
                                        {
                                            formatterValue = string.Concat(userName, AppResources.EmailSeperator, domain.Destination);
                                            // This break leaves only the loop over source domains.
                                            // Later mapping entries that also match overwrite the
                                            // value, so the last match wins.
                                            break;
                                        }
                                        else
                                        {
                                            formatterValue = string.Concat(domain.Destination, AppResources.DomainSeperator, userName);
                                            break;
                                        }
                                    }
                                    else
                                    {
                                        continue;
                                    }
                                }
                            }
                        }
                    }
                    // Every value is appended, changed or not, with a trailing
                    // Constants.SemiColon.
                    userValue.Append(string.Concat(formatterValue, Constants.SemiColon));
                }

                // Trailing Constants.SemiColonDelimiter characters are trimmed. For values a and
                // b, the builder holds a, SemiColon, b, SemiColon, and the joined string ends at
                // b.
                if (!string.IsNullOrEmpty(userValue.ToString())) //Trim Semicolon at the end of user values last char
                {
                    metadata = userValue.ToString().Trim().TrimEnd(Constants.SemiColonDelimiter);
                }
                // If the joined string is empty, the method returns Constants.NotMapped. Because
                // that is non-empty, the caller keeps the column's earlier message.
                if (!string.IsNullOrEmpty(metadata))
                {
                    retValue = this.SetMetadataValue(
                   objRemoteObjectDetails,
                   objFieldDetails,
                   userValue.ToString().Trim().TrimEnd(Constants.SemiColonDelimiter), out compiledMetadataValue);
                }
                else
                {
                    retValue = Constants.NotMapped;
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName,
                    AppResources.MasterMetadataOtherException, e.Message);
                retValue = e.Message;
            }
            return retValue;
        }


        /// <summary>
        /// Assigns the default fields value.
        /// </summary>
        /// <param name="ometadataValues">The ometadata values.</param>
        /// <param name="olist">The olist.</param>
        /// <param name="oremoteObject">The oremote object.</param>
        /// <param name="olistDetails">The olist details.</param>       
        /// <param name="oabsolutePath">The oabsolute path.</param>
        /// <returns></returns>
        private List<FieldValues> AssignDefaultFieldsValue(Dictionary<string, object> ometadataValues,
            ListDetails olist, RemoteObjectDetails oremoteObject,
            ListDetailsCache olistDetails, string oabsolutePath)
        {
            // Fills the system columns in fixed positions: content type, approval status, approval
            // comments, created date, modified date, created by and modified by, plus check-in
            // comments for files only. The choice depends on the exact runtime type of the remote
            // object.
            bool IsSite = false;
            string CheckInApprovalMessage = string.Empty;
            string absPath = string.Empty;
            List<FieldValues> fieldValues = null;
            Dictionary<string, object> objMetadataValues = null;
            ListDetails objList = null;
            RemoteObjectDetails objRemoteObject = null;
            ListDetailsCache objlistDetails = null;
            FieldValues[] fieldValue = null;
            try
            {
                fieldValues = new List<FieldValues>();
                objList = olist;
                objRemoteObject = oremoteObject;
                objlistDetails = olistDetails;
                objMetadataValues = ometadataValues;
                absPath = oabsolutePath;
                // Exact type comparison, so subclasses of RemoteFile or RemoteFolder match neither
                // branch.
                if (typeof(RemoteFile).Equals(objRemoteObject.GetType()))
                {
                    fieldValue = new FieldValues[8];
                    // IsSite marks the file branch; later it decides whether the eighth entry is
                    // added.
                    IsSite = true;
                    RemoteFile siteDetails = objRemoteObject as RemoteFile;

                    fieldValue[0] = AssignContentType(objMetadataValues, objList,
                       siteDetails,
                       objlistDetails.ContentTypeField,
                       objlistDetails.ContentTypeIDField,
                       absPath);
                    // The approval status must be computed before the approval comments, because
                    // its FieldValue text is passed as the message to
                    // AssignContentApprovalStatusComments.
                    fieldValue[1] = AssignContentApprovalStatus(objMetadataValues, objList, absPath);
                    if (fieldValue[1].FieldValue != null)
                        CheckInApprovalMessage = fieldValue[1].FieldValue.ToString();
                    fieldValue[2] = AssignContentApprovalStatusComments(objMetadataValues, CheckInApprovalMessage, absPath);
                    fieldValue[3] = AssignCreatedDate(objMetadataValues, absPath);
                    fieldValue[4] = AssignModifiedDate(objMetadataValues, objList, siteDetails, absPath);
                    fieldValue[5] = AssignCreatedBy(objMetadataValues, objList, absPath);
                    fieldValue[6] = AssignModifiedBy(objMetadataValues, siteDetails, absPath);
                    fieldValue[7] = AssignCheckInComments(objMetadataValues, absPath);
                }
                else if (typeof(RemoteFolder).Equals(objRemoteObject.GetType()))
                {
                    // Folders have no check-in comments, so only seven entries are built.
                    fieldValue = new FieldValues[7];
                    RemoteFolder folderDetails = objRemoteObject as RemoteFolder;

                    fieldValue[0] = AssignFolderContentType(objMetadataValues, objList,
                       folderDetails,
                       objlistDetails.ContentTypeField,
                       objlistDetails.ContentTypeIDField,
                       absPath);
                    fieldValue[1] = AssignFolderContentApprovalStatus(objMetadataValues, objList, absPath);
                    if (fieldValue[1].FieldValue != null)
                        CheckInApprovalMessage = fieldValue[1].FieldValue.ToString();
                    fieldValue[2] = AssignFolderContentApprovalStatusComments(objMetadataValues, CheckInApprovalMessage, absPath);
                    fieldValue[3] = AssignFolderCreatedDate(objMetadataValues, absPath);
                    fieldValue[4] = AssignFolderModifiedDate(objMetadataValues, objList, folderDetails, absPath);
                    fieldValue[5] = AssignFolderCreatedBy(objMetadataValues, objList, absPath);
                    fieldValue[6] = AssignFolderModifiedBy(objMetadataValues, folderDetails, absPath);
                }

                // Entries are added in their fixed positions. If neither type matched, fieldValue
                // is still null, so this throws; the handler below logs it and an empty list is
                // returned.
                fieldValues.Add(fieldValue[0]);
                fieldValues.Add(fieldValue[1]);
                fieldValues.Add(fieldValue[2]);
                fieldValues.Add(fieldValue[3]);
                fieldValues.Add(fieldValue[4]);
                fieldValues.Add(fieldValue[5]);
                fieldValues.Add(fieldValue[6]);

                if (IsSite == true)
                {
                    fieldValues.Add(fieldValue[7]);
                }
            }
            catch (Exception ex)
            {
                // On failure, the list as filled so far is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName,
                    AppResources.AssignDefaultMetadata,
                    absPath,
                    ex.Message);
            }

            return fieldValues;
        }

        /// <summary>
        /// Assigns the custom fields value.
        /// </summary>
        /// <param name="ometadataValues">The ometadata values.</param>
        /// <param name="olist">The olist.</param>
        /// <param name="oremoteObject">The oremote object.</param>
        /// <param name="oparentFolder">The oparent folder.</param>
        /// <param name="ocontentType">Type of the ocontent.</param>
        /// <param name="olistDetails">The olist details.</param>
        /// <param name="oabsolutePath">The oabsolute path.</param>
        /// <returns></returns>
        private List<FieldValues> AssignCustomFieldsValue(Dictionary<string, object> ometadataValues, ListDetails olist,
            RemoteObjectDetails oremoteObject,
            RemoteFolder oparentFolder,
            ContentTypes ocontentType,
            ListDetailsCache olistDetails,
            string oabsolutePath)
        {
            // Joins the results of the mapped column groups and the external columns into one
            // list. The groups are computed in one order but appended in another.
            List<FieldValues> fieldValues = null;
            IEnumerable<FieldValues> metadataValue = null;
            IEnumerable<FieldValues> util_MetadataValue = null;
            IEnumerable<FieldValues> fileMetadataValue = null;
            IEnumerable<FieldValues> functionalMetadataValue = null;
            IEnumerable<FieldValues> externalMetadataValue = null;
            Dictionary<string, object> objMetadataValues = null;
            RemoteObjectDetails objRemoteObject = null;
            ContentTypes objContentType = null;
            ListDetails objList = null;
            RemoteFolder objParentFolder = null;
            ListDetailsCache objlistDetails = null;
            try
            {
                fieldValues = new List<FieldValues>();
                objList = olist;
                objMetadataValues = ometadataValues;
                objRemoteObject = oremoteObject;
                objParentFolder = oparentFolder;
                objContentType = ocontentType;
                objlistDetails = olistDetails;

                string absPath = oabsolutePath;

                // Mapped columns are only processed when mapping settings exist; external columns
                // are handled independently below.
                if (_mappingSettings != null)
                {
                    // The same metadata, object, folder and content type are reused for each
                    // column group; only the set of columns from the list cache changes.
                    metadataValue = this.AssignMetadataValues(objMetadataValues, objList,
                        objRemoteObject, objParentFolder, objContentType,
                        objlistDetails.validMetadataColumns, absPath);
                    //Utility Columns
                    util_MetadataValue = this.AssignMetadataValues(objMetadataValues, objList,
                      objRemoteObject, objParentFolder, objContentType,
                      objlistDetails.ValidSpecificColumns, absPath);

                    functionalMetadataValue = this.AssignMetadataValues(objMetadataValues, objList,
                      objRemoteObject, objParentFolder, objContentType,
                      objlistDetails.ValidFunctionalColumns, absPath);
                    // File property columns are skipped when there are none. A failure in this
                    // group is logged on its own, so the other groups are still added.
                    if (objlistDetails.ValidFilePropertyColumns.Count > 0)
                    {
                        try
                        {
                            fileMetadataValue = this.AssignMetadataValues(objMetadataValues, objList,
                             objRemoteObject, objParentFolder, objContentType,
                             objlistDetails.ValidFilePropertyColumns, absPath);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName, AppResources.AssignValuesException, AppResources.AssignFilePropertyMethod, ex.Message);
                        }
                    }
                }
                //External Columns
                if (objMetadataValues != null && objMetadataValues.Count > 0)
                {
                    externalMetadataValue = this.AssignExternalMetadataValues(objMetadataValues, objList,
                    objRemoteObject, objParentFolder, objContentType,
                   objlistDetails.ValidExternalColumns);
                }

                // Results are appended in this order: file property, mapped, utility, functional,
                // external. Null results are skipped.
                if (fileMetadataValue != null)
                {
                    fieldValues.AddRange(fileMetadataValue);
                }

                if (metadataValue != null)
                {
                    fieldValues.AddRange(metadataValue);
                }

                if (util_MetadataValue != null)
                {
                    fieldValues.AddRange(util_MetadataValue);
                }

                if (functionalMetadataValue != null)
                {
                    fieldValues.AddRange(functionalMetadataValue);
                }
                if (externalMetadataValue != null)
                {
                    fieldValues.AddRange(externalMetadataValue);
                }
            }
            catch (Exception ex)
            {
                // On an unexpected failure, the groups appended so far are returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.XPlicaProductName, AppResources.AssignValuesException, ex.Message);
            }

            return fieldValues;
        }        

        #endregion
    }
}
