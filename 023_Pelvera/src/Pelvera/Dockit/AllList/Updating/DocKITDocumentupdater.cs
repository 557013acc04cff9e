/*
 * Resolves the raw text a document supplies for a list column into the forms the column needs, and
 * writes the results onto the field object being built. Free-text people values are sorted into
 * users, audiences and directory groups. Lookup values are mapped through entity and
 * line-of-business lookups, with resolved property details cached in lookupColumns. Managed
 * metadata terms are resolved through a chain of lookups. All of this relies on shared state from
 * the rest of the partial class: lobOperationManager, prDocKIT, prAudience, changedLookupFields
 * and mblnForceAndRemoveDomainPrefix. Most failures are logged and swallowed, so callers learn of
 * problems only from the returned strings: unresolved tokens, error text or empty results.
 */
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Library;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Data;
using Pelvera.Windows.Application.BasicFunctions;
using Pelvera.Windows.Application.Text;
using Microsoft.SharePoint.Client;
using Microsoft.BusinessData.Runtime;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.MetadataModel.Collections;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.Windows.Application.Logging;
using System.Web;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement14;
using Pelvera.DocKIT.AllList.Updating.BdcResolveManagement;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class DocKITDocumentupdater : DocKITUpdaterBase, IDocumentUpdater
    {
        #region Private Member Functions

        /// <summary>
        /// Process the Value value to be updated.
        /// </summary>
        /// <param name="masterPageValue"> Masterpage Value value to be updated</param>
        /// <param name="processingResults"> The processing results. </param>
        /// <returns> The values that could not be resolved</returns>
        internal string ParseListValue(string masterPageValue, out string processingResults)
        {
            // Resolution runs as three passes over one token list: users, then audiences, then
            // directory groups. Each pass removes the tokens it resolves from initialValueSplit,
            // so a later pass only sees what the earlier ones could not place. The validValues,
            // userAudience and userGroup accumulators feed processingResults, and the return value
            // lists what stayed unresolved.
            string validValues = StringFunctions.EmptyString;
            string userAudience = StringFunctions.EmptyString;
            string userGroup = StringFunctions.EmptyString;
            // initialValueSplit shrinks as tokens resolve. processedValueList holds the tokens
            // still unresolved and is what the method finally returns.
            List<string> initialValueSplit = new List<string>();
            List<string> processedValueList = new List<string>();
            try
            {
                // A value that both starts and ends with the CSV marker is split by the RPC
                // multi-value rules; anything else is split on every semicolon. Empty pieces are
                // kept here and skipped later by the blank-token checks.
                if (masterPageValue.StartsWith(CommonText.CSVFormatStart) && masterPageValue.EndsWith(CommonText.CSVFormatStart))
                {
                    initialValueSplit.AddRange(RpcText.SplitRpcMultiValueString(masterPageValue));
                }
                else
                {
                    initialValueSplit.AddRange(masterPageValue.Split(new char[] { ';' }));
                }
            }
            catch(Exception splitEx)
            {
                // If splitting fails the list stays empty. All three passes then do nothing,
                // processingResults holds only the two suffixes, and the method returns an empty
                // string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Value splitting error", splitEx.Message);
            }

            string[] valueDetails = null;
            try
            {
                // Each pass loops over an array copy because the loop body removes entries from
                // initialValueSplit, which would break enumeration of the list itself.
                valueDetails = initialValueSplit.ToArray();
                foreach (String token in valueDetails)
                {
                    string userIDValue = CommonText.EmptyString;
                    if (token.Trim() != StringFunctions.EmptyString)
                    {
                        // A token counts as a user when the site finds a row for it as a UPN and
                        // the row's first column is non-empty. The trimmed token is used for the
                        // query, but list operations use the untrimmed token.
                        DataRow row = lobOperationManager.getSharePointSite().getUserIDDetails(token.Trim(), UserIDQueryType.UPN, true);
                        if (row != null)
                        {
                            userIDValue = row[0].ToString();
                        }
                        if (userIDValue != CommonText.EmptyString)
                        {
                            initialValueSplit.Remove(token);
                            // Every resolved user is followed by the separator, so the user list
                            // carries a trailing separator; for example, users "a" and "b" give
                            // "a" + sep + "b" + sep.
                            validValues = validValues + token.Trim() + CommonText.MultivalueSplitString;
                        }
                        else
                        {
                            // This pass adds without a Contains check, so a repeated unresolved
                            // token appears as often as it was typed. The later passes only remove
                            // one matching entry per resolved token.
                            processedValueList.Add(token);
                        }
                    }
                }
            }
            catch (Exception ex2)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Resolving user resolution error", ex2.Message);
                // Tokens not yet resolved or recorded are kept as unresolved so later stages or
                // the caller still see them.
                foreach (String remainingToken in initialValueSplit)
                {
                    if (remainingToken.Trim() != StringFunctions.EmptyString && !processedValueList.Contains(remainingToken))
                    {
                        processedValueList.Add(remainingToken);
                    }
                }
            }
            finally
            {
                valueDetails = null;
            }

            string[] valueDetailsAudience = null;
            string auddtailValue;

            try
            {
                valueDetailsAudience = initialValueSplit.ToArray();
                foreach (String token in valueDetailsAudience)
                {
                    auddtailValue = CommonText.EmptyString;
                    if (token.Trim() != StringFunctions.EmptyString)
                    {
                        // With no audience dictionary, this pass neither removes nor adds tokens,
                        // and whatever the user pass left unresolved stays as it was.
                        if (prAudience != null)
                        {
                            // Audience keys are matched on the trimmed, lower-cased token, so "
                            // Sales " and "sales" find the same entry. The stored AudienceID, not
                            // the token, goes into the result.
                            if (prAudience.ContainsKey(token.ToLowerInvariant().Trim()))
                            {
                                auddtailValue = prAudience[token.ToLowerInvariant().Trim()].AudienceID;
                            }
                            if (auddtailValue != CommonText.EmptyString)
                            {
                                if (processedValueList.Contains(token))
                                {
                                    processedValueList.Remove(token);
                                }
                                initialValueSplit.Remove(token);
                                // Audience IDs are joined without a trailing separator, unlike the
                                // user list.
                                if (string.IsNullOrEmpty(userAudience))
                                    userAudience = auddtailValue.Trim();
                                else
                                    userAudience = userAudience + CommonText.MultivalueSplitString + auddtailValue.Trim();
                            }
                            else
                            {
                                if (!processedValueList.Contains(token))
                                {
                                    processedValueList.Add(token);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Audience resolving Error",ex1.Message);
            }
            finally
            {
                valueDetailsAudience = null;
            }

            string[] valueDetailsGroup = null;
            string auddtailValueGroup;

            try
            {
                // The group pass runs only when prDocKIT exists and reports distribution-list
                // support. Otherwise every token left after the audience pass is reported
                // unresolved.
                if (prDocKIT != null && prDocKIT.IsDistributionListsSupported)
                {
                    valueDetailsGroup = initialValueSplit.ToArray();
                    foreach (String token in valueDetailsGroup)
                    {
                        auddtailValueGroup = CommonText.EmptyString;
                        if (token.Trim() != StringFunctions.EmptyString)
                        {
                            // A non-empty display name from the directory marks the token as a
                            // group; an empty or null answer sends it to the unresolved list.
                            auddtailValueGroup = prDocKIT.GetUserADGroupDisplayName(token.Trim());
                            if (!string.IsNullOrEmpty(auddtailValueGroup))
                            {
                                if (auddtailValueGroup.StartsWith(DistributionListsText.SPSFieldNameDomain, StringComparison.InvariantCultureIgnoreCase))
                                { 
                                    // When the display name starts with the domain text (compared
                                    // case-insensitively), the first seven characters are dropped.
                                    auddtailValueGroup = auddtailValueGroup.Substring(7);
                                }
                                try
                                {
                                    // On servers with major version 14 or later, and with the
                                    // force-remove flag off, the typed token replaces the display
                                    // name. If the version query throws, the display name computed
                                    // above is kept and the group still counts as resolved.
                                    if (lobOperationManager.getSharePointSite().getServerInfo().getMajorVersion() >= 14 && !mblnForceAndRemoveDomainPrefix)
                                    {
                                       auddtailValueGroup = token.Trim();
                                    }
                                }
                                catch (Exception ex1)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Error getting SharePoint version", ex1.Message);
                                }
                                if (processedValueList.Contains(token))
                                {
                                    processedValueList.Remove(token);
                                }
                                initialValueSplit.Remove(token);
                                // Groups are joined with MultivalueSplitString2, a different
                                // separator from the one used for audiences and users.
                                if (string.IsNullOrEmpty(userGroup))
                                    userGroup = auddtailValueGroup.Trim();
                                else
                                    userGroup = userGroup + CommonText.MultivalueSplitString2 + auddtailValueGroup.Trim();
                            }
                            else
                            {
                                if (!processedValueList.Contains(token))
                                {
                                    processedValueList.Add(token);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Group resolving Error", ex1.Message);
            }
            finally
            {
                valueDetailsGroup = null;
            }

            // processingResults always has three sections in a fixed order: audiences, suffix,
            // groups, suffix, users. For example, input "a;b;c" where a is a user, b an audience
            // and c is neither gives bID + suffix + suffix + "a" + sep, and the method returns
            // "c".
            processingResults = StringFunctions.EmptyString;

            if (!string.IsNullOrEmpty(userAudience)) {
                processingResults = processingResults + userAudience;
            }

            processingResults = processingResults + CommonText.ListItemFieldValueSuffix;

            if (!string.IsNullOrEmpty(userGroup))
            {
                processingResults = processingResults + userGroup;
            }

            processingResults = processingResults + CommonText.ListItemFieldValueSuffix;

            if (!string.IsNullOrEmpty(validValues))
            {
                processingResults = processingResults + validValues;
            }

            // Unresolved tokens are returned untrimmed, joined with ListItemValueSeperator. An
            // empty string means every non-blank token was resolved.
            return string.Join(CommonText.ListItemValueSeperator, processedValueList.ToArray());
        }

        /// <summary>
        /// Setup the specified entity field value.
        /// </summary>
        /// <param name="inputField">The input field.</param>
        /// <param name="ssfEntityField">Entity field</param>
        /// <param name="docValue">The value to be applied</param>
        /// <param name="processingResults">Processing value results</param>
        internal string GetParsedValue(IFieldDetails inputField, IDOCKITSSField ssfEntityField, string docValue, out string processingResults)
        {
            // A lookup value is written onto the input field in up to three stages: the raw or
            // parsed text onto the display field, the entity's lookup value onto the internal
            // field, then the matched entity's ID and any dependent dynamic fields.
            // processingResults ends up holding the last value resolved.
            string internalFieldValue = null;
            string fieldToCheck = null;
            IFieldDetails localInputField = null;
            IDOCKITSSField localSSFEntityField = null;
            processingResults = string.Empty;

            string lookupPro2Update = string.Empty;
            string updateProperties = string.Empty;
            string lookupFieldValue = string.Empty;

            try
            {
                localInputField = inputField;
                localSSFEntityField = ssfEntityField;
                lookupPro2Update = docValue;
                // For "name:value" or encoded input, only the value part goes into the display
                // field at first; other input goes in whole. Later steps may overwrite that
                // display field.
                if (CheckValueHavingPattern(docValue, out updateProperties, out lookupFieldValue))
                {
                    UpdateLookupField(localInputField, localSSFEntityField.getRpcDisplayForm(), lookupFieldValue);
                }
                else
                {
                    UpdateLookupField(localInputField, localSSFEntityField.getRpcDisplayForm(), lookupPro2Update);
                }

                // The whole docValue, not just its value part, is passed to the entity field's
                // lookup. An empty answer stops all further processing.
                processingResults = localSSFEntityField.getLookupFieldValue(lookupPro2Update);
                if (!string.IsNullOrEmpty(processingResults))
                {
                    lookupPro2Update = processingResults;
                    fieldToCheck = localSSFEntityField.getRpcInternalForm();
                    // When the input application has exactly one lookup field, the internal form
                    // is reduced to its RPC internal name before writing.
                    if (localSSFEntityField.getInputApplication() != null && localSSFEntityField.getInputApplication().getLookupFieldCount() == 1)
                    {
                        fieldToCheck = RpcText.GetRpcInternalName(localSSFEntityField.getRpcInternalForm());
                    }
                    UpdateLookupField(localInputField, fieldToCheck, lookupPro2Update);
                    // The parse depends only on docValue, so updateProperties stays empty for
                    // input with no pattern. The entity-collection query then runs only for
                    // "name:value" or encoded input.
                    CheckValueHavingPattern(docValue, out updateProperties, out lookupFieldValue);
                    if (!string.IsNullOrEmpty(updateProperties))
                    {
                        EntityInstanceCollection idValueCollection = localSSFEntityField.getFieldCollection(updateProperties, lookupFieldValue);
                        if (idValueCollection != null)
                        {
                            foreach (EntityInstance instance in idValueCollection)
                            {
                                foreach (KeyValuePair<string, object> item in instance.FieldValues)
                                {
                                    // The entity field named by getLookupFieldIDValueID is matched
                                    // case-insensitively. Its value, or an empty string when it is
                                    // null, becomes processingResults and is written back to the
                                    // display field.
                                    if (string.Equals(item.Key, localSSFEntityField.getLookupFieldIDValueID(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        processingResults = item.Value == null ? string.Empty : item.Value.ToString();
                                        if (typeof(ClientSPSLookupFieldType).Equals(localInputField.GetType()))
                                        {
                                            lookupPro2Update = processingResults;
                                        }
                                        else
                                        {
                                            // Non-lookup field objects on applications newer than
                                            // SPS2007 get the bare ID; older ones get the ID
                                            // behind ListItemValueIDSeperator. Lookup-field
                                            // objects always get the bare ID.
                                            if (localSSFEntityField.getInputApplication().getSharePointSite().RequestManager.getApplicationType() > ApplicationType.SPS2007)
                                            {
                                                lookupPro2Update = processingResults;
                                            }
                                            else
                                            {
                                                lookupPro2Update = CommonText.ListItemValueIDSeperator + processingResults;
                                            }
                                        }
                                        UpdateLookupField(localInputField, localSSFEntityField.getRpcDisplayForm(), lookupPro2Update);
                                    }

                                    // Dynamic value fields are keyed by URL-encoded field names,
                                    // so each entity field name is encoded before the check.
                                    string fieldName = System.Web.HttpUtility.UrlEncode(item.Key);
                                    if (localSSFEntityField.getDynamicValueFields().ContainsKey(fieldName))
                                    {
                                        string dynamicValue = string.Empty;
                                        string fieldValueReplacing = string.Empty;
                                        fieldValueReplacing = localSSFEntityField.getDynamicValueFields()[fieldName];
                                        if (localSSFEntityField.getInputApplication() != null)
                                        {
                                            foreach (IDOCKITSSField internalField in localSSFEntityField.getInputApplication().getAppFields())
                                            {
                                                try
                                                {
                                                    // The mapped name is compared case-insensitively
                                                    // with the display form of the application's other
                                                    // fields; the field being processed is skipped. Only
                                                    // the first match is updated, and an error on one
                                                    // candidate is logged while the loop goes on to the
                                                    // next.
                                                    if (!internalField.Equals(localSSFEntityField) && string.Equals(fieldValueReplacing, internalField.getRpcDisplayForm(), StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        if (typeof(ClientSPSApplicationType).Equals(localInputField.GetType()))
                                                        {
                                                            UpdateLookupFieldDynamic(localInputField, internalField, item.Value == null ? string.Empty : item.Value.ToString(), out dynamicValue);
                                                        }
                                                        else
                                                        {
                                                            UpdateLookupFieldDynamic(localInputField, internalField, item.Value == null ? string.Empty : item.Value.ToString(), out dynamicValue);
                                                        }
                                                        break;
                                                    }
                                                }
                                                catch (Exception ex3)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Dynamic field value update error", ex3.Message);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

            }
            catch (Exception rawProValue)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, rawProValue.Message);
            }
            return internalFieldValue;
        }

        internal void UpdateLookupField(IFieldDetails updateInputField, string fieldName, string fieldValue)
        {
            // Dispatch uses exact runtime types, so a subclass of these types matches no branch.
            // Any other type is ignored without error. Lookup-field objects use
            // SetLookupFieldValue; the other two use SetFieldValue.
            if (typeof(ClientSPSApplicationType).Equals(updateInputField.GetType()))
            {
                ClientSPSApplicationType client = null;
                client = updateInputField as ClientSPSApplicationType;
                client.SetFieldValue(fieldName, fieldValue);
                client = null;
                return;
            }
            if (typeof(ClientSPSGroupType).Equals(updateInputField.GetType()))
            {
                ClientSPSGroupType groupType = null;
                groupType = updateInputField as ClientSPSGroupType;
                groupType.SetFieldValue(fieldName, fieldValue);
                groupType = null;
                return;
            }
            if (typeof(ClientSPSLookupFieldType).Equals(updateInputField.GetType()))
            {
                ClientSPSLookupFieldType cspsLookup = null;
                cspsLookup = updateInputField as ClientSPSLookupFieldType;
                cspsLookup.SetLookupFieldValue(fieldName, fieldValue);
                cspsLookup = null;
            }
        }

        /// <summary>
        /// The value must not be null, because the StartsWith test sits outside both try blocks. A
        /// false result comes with both out values empty unless the encoded parse fails part-way.
        /// </summary>
        internal static bool CheckValueHavingPattern(string value, out string lookupFieldName, out string lookupFieldValue)
        {
            bool blnValid = false;
            lookupFieldName = string.Empty;
            lookupFieldValue = string.Empty;
            int currentPosition;

            // The encoded form needs the encoding prefix (case-insensitive) and at least one
            // EncodeValuesplit. The last occurrence of the split marks where the name ends.
            if (value.StartsWith(CommonText.MultiValueLookupEncoding, StringComparison.InvariantCultureIgnoreCase) && value.LastIndexOf(CommonText.EncodeValuesplit, StringComparison.InvariantCultureIgnoreCase) >= 0)
            {
                try
                {
                    currentPosition = value.LastIndexOf(CommonText.EncodeValuesplit, StringComparison.InvariantCultureIgnoreCase);
                    // The value is read from seven characters past the last split marker, and the
                    // name from character seven up to that marker. If the marker sits before
                    // position seven, Substring throws, the error is logged and the result is
                    // false.
                    lookupFieldValue = value.Substring(currentPosition + 7);
                    lookupFieldName = value.Substring(7, currentPosition - 7);
                    blnValid = true;

                }
                catch (Exception ex1)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Error parsing multivalue Encoded lookup value.",ex1.Message);
                }
            }
            else
            {
                try
                {
                    // The plain form splits at the first colon only. "Region:North" gives name
                    // "Region" and value "North"; "a:b:c" gives "a" and "b:c"; ":x" gives an empty
                    // name and "x" and still returns true; no colon returns false.
                    int valueIndex = value.IndexOf(':');
                    if (valueIndex > -1)
                    {
                        lookupFieldName = value.Substring(0, valueIndex);
                        lookupFieldValue = value.Substring(valueIndex + 1);
                        blnValid = true;
                    }
                }
                catch (Exception ex1)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Error parsing multivalue lookup", ex1.Message);
                }


            }
            return blnValid;
        }

        internal string ExtractColumn(IDOCKITSSField ssfEntityField, string value, out string internalFieldValue, out LobSystemDetails lobValue)
        {
            // Returns an error message, which is empty on success and also for null or whitespace
            // input. The out values carry the internal field key and the line-of-business details
            // when a property is found.
            string errorMessage = string.Empty;
            string lookupFieldName;
            string fieldValue;
            LookupDataColumn lookupColumn = null;
            internalFieldValue = string.Empty;
            lobValue = null;
            try
            {
                if (!string.IsNullOrEmpty(value) && value.Trim() != string.Empty)
                {
                    if (prDocKIT != null && prDocKIT.IsDistributionListsSupported)
                    {
                        // The cache is keyed by the raw value text, so the same text reused for
                        // another column hits the same cache entry.
                        if (lookupColumns != null && lookupColumns.ContainsKey(value))
                        {
                            lookupColumn = lookupColumns[value];
                            internalFieldValue = lookupColumn.PropertyInternalFieldKey;
                            lobValue = lookupColumn.PropertyLobDetails;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Information, "Proerty details found in cache", value);
                        }
                        else
                        {
                            // Because the value already contains a colon, the plain parse cannot
                            // fail. A false result here can only come from a failing encoded
                            // parse, which is reported as an invalid multi-value format.
                            if (value.IndexOf(':') >= 0)
                            {
                                if (CheckValueHavingPattern(value, out lookupFieldName, out fieldValue))
                                {
                                    lobValue = prDocKIT.GetPropertyDetailsOfColumns(lobOperationManager.getSharePointSite().getSiteCollection(), lobOperationManager.getID().ToString(), ssfEntityField.getRpcDisplayForm(), lookupFieldName, fieldValue, out errorMessage);
                                }
                                else
                                {
                                    errorMessage = CommonText.InvalidMultivalueFormat + ssfEntityField.getColumnName() + CommonText.SeeLogforMoreInformation;
                                }

                            }
                            else
                            {
                                // Values without a colon are sent whole to the overload that takes
                                // no separate property name.
                                lobValue = prDocKIT.GetPropertyDetailsOfColumns(lobOperationManager.getSharePointSite().getSiteCollection(), lobOperationManager.getID().ToString(), ssfEntityField.getRpcDisplayForm(), value, out errorMessage);
                            }

                            // Only successful lookups are cached, so a failing value is queried
                            // again on every call.
                            if (lobValue != null)
                            {
                                internalFieldValue = lobValue.EncodedPropertyFieldKey;
                                if (lookupColumns == null)
                                {
                                    lookupColumns = new Dictionary<string, LookupDataColumn>();
                                }
                                if (lookupColumns != null && (!lookupColumns.ContainsKey(value)))
                                {
                                    lookupColumns.Add(value, new LookupDataColumn(internalFieldValue, lobValue));
                                }
                            }
                            else
                            {
                                // The service's own error text is embedded between the
                                // property-not-found message parts, along with the column name.
                                errorMessage = CommonText.PropertyNotFoundTitle + ssfEntityField.getColumnName() + CommonText.PropertyNotFoundPart2 + errorMessage + CommonText.PropertyNotFoundPart3;
                            }
                        }
                    }
                    else
                    {
                        // Without distribution-list support, nothing is looked up and a message
                        // asking for that setup is returned instead.
                        errorMessage = CommonText.CreateDistributionListforLObs + ssfEntityField.getColumnName() +CommonText.SeeLogforMoreInformation;
                    }
                }
            }
            catch (Exception ex)
            {
                // On an exception, internalFieldValue is cleared but lobValue keeps whatever was
                // assigned before the failure, and the exception text becomes the returned
                // message.
                internalFieldValue = string.Empty;
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITLibUpdate, LogMessageTypes.Error, "Error extracting Column name from LOB System", ex.Message);
            }
            return errorMessage;
        }

        internal string ResolveDistributionListValue(string value)
        {
            // Returns an empty string when distribution lists are unsupported or when resolving
            // throws; otherwise returns whatever prDocKIT resolves.
            string resolvedValue = string.Empty;
            try
            {
                if (prDocKIT != null && prDocKIT.IsDistributionListsSupported)
                {
                    resolvedValue = prDocKIT.ResolveDistributionList(value);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Error resolving distribution list value", ex.Message);
            }
            return resolvedValue;
        }

        internal string GenerateBDC(IDOCKITSSField updateInputField, string lobColumnValuesExists, string bdcInputParameter)
        {
            BDCFieldsResolver resolver = null;
            ResolveResult result = null;
            string genMetadataValues = string.Empty;

            try
            {
                // The resolver service address is built from the site collection URL plus the
                // BDCResolver path, and the call uses the current request credentials.
                resolver = new BDCFieldsResolver();
                resolver.Url = string.Concat(lobOperationManager.getSharePointSite().getSiteCollection(), CommonText.BDCResolver);
                resolver.Credentials = lobOperationManager.getSharePointSite().RequestManager.getCurrentCredentials();
                result = resolver.Resolve(updateInputField.ApplicationName(), updateInputField.ApplicationEntityName(), bdcInputParameter, lobColumnValuesExists);
                // Both a unique and a multiple match yield the returned identifier. Any other
                // status leaves the result empty, as does an exception such as a null result,
                // which is caught and logged.
                if (result.Status == ResolveStatus.UniqueMatch || result.Status == ResolveStatus.MultipleMatch)
                {
                    genMetadataValues = result.Identifier.Value;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, ex.Message);
            }
            finally
            {
                // The resolver is disposed in finally, so it is released on both success and
                // failure.
                if (resolver != null)
                {
                    resolver.Dispose();
                    resolver = null;
                }
            }

            return genMetadataValues;
        }

        internal void UpdateTaxonomyField(IFieldDetails updateInputField, string fieldName, string fieldValue)
        {
            // Uses the same exact-type dispatch as UpdateLookupField. Field objects of other types
            // are left unchanged.
            if (typeof(ClientSPSApplicationType).Equals(updateInputField.GetType()))
            {
                ClientSPSApplicationType client = null;
                client = updateInputField as ClientSPSApplicationType;
                client.SetFieldValue(fieldName, fieldValue);
                client = null;
                return;
            }
            if (typeof(ClientSPSGroupType).Equals(updateInputField.GetType()))
            {
                ClientSPSGroupType clientGroup = null;
                clientGroup = updateInputField as ClientSPSGroupType;
                clientGroup.SetFieldValue(fieldName, fieldValue);
                clientGroup = null;
                return;
            }
            if (typeof(ClientSPSLookupFieldType).Equals(updateInputField.GetType()))
            {
                ClientSPSLookupFieldType clientLookup = null;
                clientLookup = updateInputField as ClientSPSLookupFieldType;
                clientLookup.SetLookupFieldValue(fieldName, fieldValue);
                clientLookup = null;
            }
        }

        internal string GenerateManagedMetadata(IFieldDetails processInputSSF, IDOCKITSSField dockitReplacementField, string overRiddenValue, out string processingResults)
        {
            // Returns an error message, which is empty when resolution succeeded or there was
            // nothing to do. processingResults receives the term labels written to the lookup
            // check field. WssID starts at 100 and is replaced by the input application's list ID;
            // only the multi-value branch passes it on.
            int WssID = 100;
            string processingFailed = string.Empty;
            string processResult = string.Empty;
            processingResults = string.Empty;
            string checkRes5 = string.Empty;
            string termMissMatch = string.Empty;

            // Only LOOK_UP and LOOK_UP_MULTI are handled; any other field type returns an empty
            // message and changes nothing. An empty override value also skips its branch.
            switch (dockitReplacementField.getReplacingFieldType())
            {
                case FieldType.LOOK_UP:
                    if (!string.IsNullOrEmpty(overRiddenValue))
                    {
                        string checkRes2 = CommonText.EmptyString;
                        int checkRes1 = -1;
                        try
                        {
                            WssID = dockitReplacementField.getInputApplication().getListID();
                            checkRes2 = overRiddenValue.Trim();
                            overRiddenValue = string.Empty;
                            // A single-value column rejects a semicolon anywhere after the first
                            // character. A semicolon at position zero passes this check and goes
                            // to term lookup.
                            if (checkRes2.IndexOf(';') > 0)
                            {
                                processingFailed = CommonText.EmptyString + dockitReplacementField.getColumnName() + CommonText.OverRiddenManagedFormat;
                            }
                            else if (dockitReplacementField != null)
                            {
                                // The term is looked up by name or ID first. The substitute-ID
                                // lookup runs only when nothing was found and the field allows
                                // metadata from terms. A TermMismatch there produces the
                                // more-than-one-found message.
                                TaxonomyFieldValue processedResult = dockitReplacementField.GetTermbyNameOrID(checkRes2);
                                if (processedResult == null && dockitReplacementField.CanGetMetadataFromTerm())
                                {
                                    try
                                    {
                                        processedResult = GetTermByIDOrWSSId(dockitReplacementField, checkRes2);
                                    }
                                    catch (TermMismatch)
                                    {
                                        processedResult = null;
                                        processingFailed = CommonText.GreaterThanOneFound + checkRes2 + CommonText.GreaterThanOneFoundEnd;
                                    }
                                    catch (Exception ex)
                                    {
                                        processedResult = null;
                                        processingFailed = ex.Message;
                                    }
                                }
                                if (processedResult != null)
                                {
                                    // For a term labelled "Finance" with GUID G, processingResults
                                    // becomes "Finance" + TaxonomyGuidSeperator + G. processResult
                                    // prefixes that with checkRes1, which stays -1, and
                                    // XmlValueDelimiter.
                                    processingResults = processedResult.Label + TaxonomyField.TaxonomyGuidSeperator + processedResult.TermGuid;
                                    processResult = checkRes1 + CommonText.XmlValueDelimiter + processingResults;
                                    if (string.IsNullOrEmpty(processResult)) {
                                        overRiddenValue = checkRes2;
                                    }
                                    else
                                    {
                                        overRiddenValue = processResult;
                                    }
                                }
                                else
                                {
                                    // A more specific error from the fallback lookup is kept; the
                                    // generic term-not-found message is used only when no error
                                    // was recorded.
                                    if (string.IsNullOrEmpty(processingFailed)) {
                                        checkRes5 = checkRes2;
                                        processingFailed = CommonText.TermNotFoundTitle + checkRes5 + CommonText.TermNotFoundPart2 + dockitReplacementField.getColumnName() + CommonText.TermNotFoundPart3; 
                                    }
                                   
                                }
                               
                                if (string.IsNullOrEmpty(processingFailed) && !string.IsNullOrEmpty(processResult))
                                {
                                    try
                                    {
                                        // checkRes1 is still -1 here, so the field is recorded
                                        // once in changedLookupFields. The display field then gets
                                        // the value with the index prefix, and the lookup check
                                        // field gets label and GUID only.
                                        if (checkRes1 == -1 && !changedLookupFields.Contains(dockitReplacementField))
                                        {
                                            changedLookupFields.Add(dockitReplacementField);
                                        }
                                        UpdateTaxonomyField(processInputSSF, dockitReplacementField.getRpcDisplayForm(), processResult);
                                        UpdateTaxonomyField(processInputSSF, dockitReplacementField.getLookupCheckFieldName(), processingResults);
                                    }
                                    catch (Exception taxonomyUpdateEx)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Taxonomy Column Update error for", dockitReplacementField.getColumnName(), taxonomyUpdateEx.Message);
                                    }
                                }

                            }
                            else
                            {
                                processingFailed = CommonText.UserDefinedTermIDFormatCheck + dockitReplacementField.getColumnName() + CommonText.UserDefinedTermIDEndText;
                            }

                        }

                        catch (Exception termProcessingEx)
                        {
                            // On an unexpected error, the trimmed input is restored and logged,
                            // and any message already set in processingFailed is kept.
                            overRiddenValue = checkRes2;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, termProcessingEx.Message);
                        }

                    }
                    break;
                case FieldType.LOOK_UP_MULTI:
                    if (!string.IsNullOrEmpty(overRiddenValue))
                    {
                        string checkRes2 = CommonText.EmptyString;
                        int termIndex = -1;
                        try
                        {
                            WssID = dockitReplacementField.getInputApplication().getListID();
                            checkRes2 = overRiddenValue.Trim();
                            overRiddenValue = string.Empty;
                            if (dockitReplacementField != null)
                            {
                                // Empty entries are dropped, so "A;;B" is treated as the two
                                // tokens A and B. Each token is resolved on its own.
                                string[] valuList = checkRes2.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                                if (valuList != null)
                                {
                                    foreach (String listToken in valuList)
                                    {
                                        TaxonomyFieldValue tokenTax = null;
                                        // Fields whose display form is the managed property field
                                        // go through a longer chain: property lookup, then
                                        // prDocKIT term details, then term details from the site,
                                        // then the substitute-ID lookup. Each later step runs only
                                        // while nothing has been found.
                                        if (string.Equals(dockitReplacementField.getRpcDisplayForm(), CommonText.ManagedPropertyField, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            tokenTax = dockitReplacementField.getLookupApplication().getSharePointSite().GetTaxonomyValuebyProperty(dockitReplacementField.getDisplayFieldName(), listToken, new Guid(dockitReplacementField.getListID()));
                                            if (tokenTax == null)
                                            {
                                                if (prDocKIT != null && prDocKIT.IsDistributionListsSupported)
                                                {
                                                    TermDetails[] terms = prDocKIT.GetPropertyDetails(dockitReplacementField.getInputApplication().getID(), dockitReplacementField.getDisplayFieldName(), listToken, WssID);
                                                    TermDetails foundTerm = null;
                                                    if (terms != null && terms.Length > 0)
                                                    {
                                                        // Tokens containing the GUID separator are matched
                                                        // against full term paths, with pipe characters
                                                        // turned into that separator. Other tokens are
                                                        // matched against term labels. Both comparisons are
                                                        // trimmed and case-insensitive, and the first match
                                                        // wins.
                                                        if (listToken.Contains(TaxonomyField.TaxonomyGuidSeperator))
                                                        {
                                                            foreach (TermDetails tempTerm in terms)
                                                            {
                                                                if (string.Equals(tempTerm.TermPath.Replace(CommonText.GeneralPipeChar,TaxonomyField.TaxonomyGuidSeperator).Trim(), listToken.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    foundTerm = tempTerm;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            foreach (TermDetails tempTerm in terms)
                                                            {
                                                                if (string.Equals(tempTerm.TermLabel.Trim(), listToken.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    foundTerm = tempTerm;
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                    }
                                                    if (foundTerm != null)
                                                    {
                                                        tokenTax = new TaxonomyFieldValue(foundTerm.TermLabel, foundTerm.TermGUID, foundTerm.TermPath);
                                                    }
                                                }
                                                if (tokenTax == null)
                                                {
                                                    tokenTax = dockitReplacementField.getLookupApplication().getSharePointSite().GetTermByDetails(listToken);
                                                }
                                                if (tokenTax == null && dockitReplacementField.CanGetMetadataFromTerm())
                                                {
                                                    try
                                                    {
                                                        tokenTax = GetTermByIDOrWSSId(dockitReplacementField, listToken);
                                                        // After a substitute-ID attempt, the site's metadata
                                                        // cache is extracted and the property lookup is
                                                        // tried again. Any term found is pushed into that
                                                        // cache for later tokens.
                                                        dockitReplacementField.getLookupApplication().getSharePointSite().ExtractLTCacheMetaData();
                                                        if (tokenTax == null)
                                                        {
                                                            tokenTax = dockitReplacementField.getLookupApplication().getSharePointSite().GetTaxonomyValuebyProperty(dockitReplacementField.getDisplayFieldName(), listToken, new Guid(dockitReplacementField.getListID()));
                                                        }
                                                        if (tokenTax != null)
                                                        {
                                                            dockitReplacementField.getLookupApplication().getSharePointSite().PushLTMetadataCache(tokenTax);
                                                        }
                                                    }
                                                    catch (TermMismatch)
                                                    {
                                                        tokenTax = null;
                                                        // Tokens with ambiguous matches are collected, each
                                                        // followed by a pipe character. They are reported
                                                        // apart from tokens that were not found at all.
                                                        termMissMatch = termMissMatch + listToken + CommonText.GeneralPipeChar;
                                                    }
                                                    catch (Exception termProcessEx)
                                                    {
                                                        tokenTax = null;
                                                        processingFailed = termProcessEx.Message;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            tokenTax = dockitReplacementField.GetTermbyNameOrID(listToken);
                                            if (tokenTax == null && dockitReplacementField.CanGetMetadataFromTerm())
                                            {
                                                try
                                                {
                                                    tokenTax = GetTermByIDOrWSSId(dockitReplacementField, listToken);
                                                }
                                                catch (TermMismatch)
                                                {
                                                    tokenTax = null;
                                                    termMissMatch = termMissMatch + listToken + CommonText.GeneralPipeChar;
                                                }
                                                catch (Exception termProcessEx)
                                                {
                                                    tokenTax = null;
                                                    processingFailed = termProcessEx.Message;
                                                }
                                            }
                                        }


                                        if (tokenTax != null)
                                        {
                                            // Found terms are appended in order. The pipe
                                            // character separates entries in processingResults and
                                            // MultivalueSplitString separates entries in
                                            // processResult; the first entry has no leading
                                            // separator.
                                            processingResults = processingResults + string.Format(CommonText.ManagedFieldLabelTemplate, string.IsNullOrWhiteSpace(processingResults) ? string.Empty : CommonText.GeneralPipeChar, tokenTax.Label, tokenTax.TermGuid);
                                            processResult = processResult + string.Format(CommonText.ManagedFieldGuidTemplate, string.IsNullOrWhiteSpace(processResult) ? string.Empty : CommonText.MultivalueSplitString, termIndex, tokenTax.Label, tokenTax.TermGuid);
                                            if (string.IsNullOrEmpty(processResult))
                                            {
                                                overRiddenValue = checkRes2;
                                            }
                                            else
                                            {
                                                overRiddenValue = processResult;
                                            }
                                        }
                                        else
                                        {
                                            // Once an exception message has been recorded, later
                                            // unmatched tokens are no longer added to the
                                            // not-found list.
                                            if (string.IsNullOrEmpty(processingFailed))
                                            {
                                                checkRes5 = checkRes5 + listToken + CommonText.GeneralPipeChar;
                                            }
                                        }
                                    }
                                }

                                // Found terms are written even when other tokens failed. For
                                // example, with A and C found and B missing, both fields receive A
                                // and C, and the method then returns a not-found message ending in
                                // "B|".
                                if (string.IsNullOrEmpty(processingFailed) && !string.IsNullOrEmpty(processResult))
                                {
                                    try
                                    {
                                        if (termIndex == -1 && !changedLookupFields.Contains(dockitReplacementField))
                                        {
                                            changedLookupFields.Add(dockitReplacementField);
                                        }
                                        UpdateTaxonomyField(processInputSSF, dockitReplacementField.getRpcDisplayForm(), processResult);
                                        UpdateTaxonomyField(processInputSSF, dockitReplacementField.getLookupCheckFieldName(), processingResults);
                                    }
                                    catch (Exception taxonomyUpdateEx)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, "Taxonomy Column Multi Update error for", dockitReplacementField.getColumnName(), taxonomyUpdateEx.Message);
                                    }
                                }

                                // Ambiguous tokens take precedence: when any exist, the not-found
                                // list is left out of the message. Either message replaces an
                                // exception message recorded earlier.
                                if (!string.IsNullOrEmpty(termMissMatch))
                                {
                                    processingFailed = CommonText.MultiTermNotFoundBeginString + dockitReplacementField.getColumnName() + CommonText.MultiTermNotFoundMiddleString + termMissMatch;
                                }
                                else if (!string.IsNullOrEmpty(checkRes5))
                                {
                                    processingFailed = CommonText.MultiTermNotFoundBeginString + dockitReplacementField.getColumnName() + CommonText.MultiTermNotFoundEndString + checkRes5;
                                }
                            }
                            else
                            {
                                processingFailed = CommonText.UserDefinedTermIDFormatCheck + dockitReplacementField.getColumnName() + CommonText.UserDefinedTermIDEndText;
                            }
                        }
                        catch (Exception termProcessingEx)
                        {
                            // As in the single-value branch, an unexpected error restores the
                            // trimmed input and keeps any message already recorded.
                            overRiddenValue = checkRes2;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, termProcessingEx.Message);
                        }

                    }
                    break;
            }
            return processingFailed;
        }
        /// <summary>
        /// Gets the term by ID or substitution id.
        /// </summary>
        /// <param name="replacementField">The replacement field.</param>
        /// <param name="inputTermProcessed">The input term to process.</param>
        /// <param name="substitutedID">The substituted identifier.</param>
        private TermDetails GetTermByIDOrWSSId(IDOCKITSSField replacementField, string inputTermProcessed, int substitutedID)
        {
            // Returns null unless prDocKIT supports distribution lists, and also returns null on
            // error. Without the GUID separator, the first term returned for the whole input wins.
            // With it, the last segment is queried and a candidate must also match the path before
            // that segment.
            string processingTerm = string.Empty;
            bool sideIndicator = false;
            TermDetails processedTermValue = null;
            string tokenTaxPath = string.Empty;
            string filterTerm = string.Empty;
            string filterStore = string.Empty;

            try
            {
                if (prDocKIT != null && prDocKIT.IsDistributionListsSupported)
                {
                    processingTerm = inputTermProcessed.Trim();
                    tokenTaxPath = processingTerm;
                    // For an input written as "GeoSEuropeSFrance", with S standing for the
                    // separator, the query uses "France" and the parent filter becomes
                    // "GeoSEurope". Ends are trimmed, but spaces around inner separators are not.
                    if (processingTerm.IndexOf(TaxonomyField.TaxonomyGuidSeperator) >= 0)
                    {
                        sideIndicator = true;
                        int termIndex2 = processingTerm.LastIndexOf(TaxonomyField.TaxonomyGuidSeperator);
                        if (termIndex2 > -1)
                        {
                            tokenTaxPath = processingTerm.Substring(termIndex2 + 1);
                            filterTerm = processingTerm.Substring(0, termIndex2).Trim();
                        }
                    }
                    
                    TermDetails[] terms = prDocKIT.GetPropertyDetails(replacementField.getInputApplication().getID(), replacementField.getRpcDisplayForm(), tokenTaxPath, substitutedID);
                    if (terms != null && terms.Length > 0)
                    {
                        if (sideIndicator)
                        {
                            foreach (TermDetails tempTerm in terms)
                            {
                                string tempPath = string.Empty;
                                filterStore = string.Empty;
                                try
                                {
                                    if (tempTerm != null)
                                    {
                                        // Each candidate's parent path is its TermPath with pipes
                                        // replaced by the separator, cut at the last separator. If
                                        // the filter starts with the store name plus the
                                        // separator, the store name is added in front of the
                                        // parent path before comparing. A path with no separator
                                        // gets the store name alone as its parent.
                                        tempPath = tempTerm.TermPath.Replace(CommonText.GeneralPipeChar,TaxonomyField.TaxonomyGuidSeperator).Trim();
                                        int tempIndex1 = tempPath.LastIndexOf(TaxonomyField.TaxonomyGuidSeperator);
                                        if (tempIndex1 > -1)
                                        {
                                            if (filterTerm.StartsWith(replacementField.getStoreName() + TaxonomyField.TaxonomyGuidSeperator, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                filterStore = replacementField.getStoreName() + TaxonomyField.TaxonomyGuidSeperator + tempPath.Substring(0, tempIndex1).Trim();
                                            }
                                            else
                                            {
                                                filterStore = tempPath.Substring(0, tempIndex1).Trim();
                                            }
                                        }
                                        else
                                        {
                                            filterStore = replacementField.getStoreName();
                                        }
                                    }
                                    // The comparison is case-insensitive and the first matching
                                    // candidate wins. An error on one candidate is logged and the
                                    // remaining candidates are still checked.
                                    if (filterStore.Equals(filterTerm, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        processedTermValue = tempTerm;
                                        break;
                                    }
                                }
                                catch (Exception term1Ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, TaxonomyMetadataText.MetadataValueReuseAConflict, inputTermProcessed, term1Ex.Message);
                                }
                            }
                        }
                        else
                        {
                            // Without a path filter, the order returned by GetPropertyDetails
                            // decides the result, and only the first term is used.
                            processedTermValue = terms[0];
                        }
                    }
                }
            }
            catch (Exception getDocKITTaxEx)
            {
                // Any failure in the query itself yields null after logging, and the input text is
                // written to the log with the error.
                processedTermValue = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategories.DocKITListUpdate, LogMessageTypes.Error, inputTermProcessed, getDocKITTaxEx.Message);
            }
            return processedTermValue;
        }
        #endregion
    }
}
