/*
 * Turns one SharePoint column value into its export text, according to the column type and a
 * custom format taken from the export settings. GetMatchedMetadataFormat switches on the column
 * type and hands the value to an Assign* helper for that type, then appends the result to
 * gListData. AssignMatchedMetadataFormats finds the configured format for a column type. All
 * helpers share grayErrorLog, gColumnName, gListName and gFieldValue. On failure each helper
 * returns the original text and writes one entry per column name to grayErrorLog. gColumnName is
 * assigned on entry to GetMatchedMetadataFormat. gListName and gFieldValue are read here but never
 * assigned.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.DirectoryServices.AccountManagement;
using System.Linq;
using System.Net;

using Microsoft.SharePoint.Client;

using Pelvera.Common.Configuration;
using Pelvera.Common.SPAuthentication;
using Pelvera.Common.SPListXAD;
using Pelvera.Common.SPListXLog;
using Pelvera.Common.SPListXSync;
using Pelvera.Common.SPListXUtility;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.Windows.Application;

using ADPrincipal = System.DirectoryServices.AccountManagement.Principal;
using UserGroupRow = Pelvera.SharePoint.Remoting.Schema.SiteUserGroup.UserGroupRow;

namespace Pelvera.SPListX.Exporting.Utility
{
    public partial class GetMetadataFormat : ErrorHandler, IExportComponent, IMetadataFormatter
    {         

        #region Functions

        /// <summary>
        /// Every case ends by appending a value to gListData, usually the helper's output. Types
        /// with no special handling, and the catch, append the raw fieldValue. column is used only
        /// by the number branch.
        /// </summary>
        private void GetMatchedMetadataFormat(string columnType, string fieldValue, ICollaborationSite spSite, MetadataFormats metadataFormat, Field column)
        {
            string userLogin = string.Empty;
            // gColumnName must be set before any helper runs, because each helper checks whether
            // grayErrorLog already contains this name before appending an entry. That check limits
            // the log to one entry per column name.
            gColumnName = metadataFormat.columnName;
            try
            {
                switch (columnType)
                {
                    case eText:
                        gListData.Add(fieldValue);
                        break;
                    case eNumber:
                        // For list exports that pass a Field, the number is read from the site
                        // with GetFieldValue instead of the supplied fieldValue. Otherwise, or if
                        // that read throws, the supplied fieldValue goes through the same
                        // decode-and-format steps.
                        if (spSite.IsListExport() && column != null)
                        {
                            try
                            {
                                string columnValue = string.Empty;
                                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eDetails, spSite.GetCurrentFieldName());
                                columnValue = spSite.GetFieldValue(column as CollaborationField);
                                // HTML decoding happens only when gListData.IsList is set. Other
                                // targets keep any entities as they are.
                                if (gListData.IsList)
                                    columnValue = System.Web.HttpUtility.HtmlDecode(columnValue);
                                // The decimal-separator format goes through AssignNumber. The
                                // period-separator format, and any other, passes the text through unchanged.
                                if (metadataFormat.customFormat.Equals(eNumberDecimalSeparator))
                                    gListData.Add(AssignNumber(columnValue));
                                else
                                    gListData.Add(columnValue);
                            }
                            catch (Exception exMetaData)
                            {
                                // A failed site read is logged, not recorded in grayErrorLog, and
                                // the passed-in fieldValue is used instead, so the column still
                                // gets a value.
                                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eReadMetadataFailed, exMetaData.Message);
                                if (gListData.IsList)
                                    fieldValue = System.Web.HttpUtility.HtmlDecode(fieldValue);
                                if (metadataFormat.customFormat.Equals(eNumberDecimalSeparator))
                                    gListData.Add(AssignNumber(fieldValue));
                                else
                                    gListData.Add(fieldValue);
                            }
                        }
                        else
                        {
                            if (gListData.IsList)
                                fieldValue = System.Web.HttpUtility.HtmlDecode(fieldValue);
                            if (metadataFormat.customFormat.Equals(eNumberDecimalSeparator))
                                gListData.Add(AssignNumber(fieldValue));
                            else
                                gListData.Add(fieldValue);
                        }
                        break;
                    case eChoice:
                        StringCollection booleanValue = null;
                        booleanValue = spSite.GetChoices();
                        // A stored choice such as "Red;#" becomes "Red;" and then "Red". Only
                        // trailing separators are trimmed, so a leading ";#" would remain as ";".
                        userLogin = fieldValue.Replace(";#", ";").TrimEnd(';');
                        // intResult ends as the 1-based position of the value in the site's choice
                        // list. With choices {"Red","Green"}, "Green" gives 2. An unmatched "Blue"
                        // runs past the end and gives 3, which is the choice count plus one.
                        int intResult = 1;
                        foreach (string id in booleanValue)
                        {
                            if (id.Equals(userLogin))
                                break;
                            else
                                intResult++;
                        }
                        // The position is passed as lookupID, so a format containing the eID
                        // placeholder shows the choice's position.
                        gListData.Add(AssignLookupData(userLogin, metadataFormat.customFormat, spSite, intResult.ToString()));
                        break;
                    case eMultiChoice:
                        booleanValue = spSite.GetChoices();
                        // A multi-choice value like ";#A;#B;#" becomes ";A;B;", then "A;B;", and
                        // splits into ["A","B",""]. The loop stops before the last element, which
                        // here is the empty piece after the final separator.
                        userLogin = fieldValue.Replace(";#", ";").TrimStart(';');
                        string[] splitValue = userLogin.Split(';');
                        userLogin = string.Empty;
                        for (int intCount = 0; intCount < splitValue.Count() - 1; intCount++)
                        {
                            // choiceIndex restarts at 1 for each piece, so each item gets its own
                            // 1-based position in the choice list. An unmatched item gets the
                            // count plus one.
                            int choiceIndex = 1;
                            if (!string.IsNullOrEmpty(splitValue[intCount]))
                            {
                                foreach (string id in booleanValue)
                                {
                                    if (id.Equals(splitValue[intCount]))
                                        break;
                                    else
                                        choiceIndex++;
                                }
                                // Each formatted item is combined with the text built so far
                                // through eCommaFieldSeperator. A leading ';' left on the first
                                // item is removed when the result is added.
                                userLogin = string.Format(eCommaFieldSeperator, userLogin, AssignLookupData(splitValue[intCount], metadataFormat.customFormat, spSite, choiceIndex.ToString()));
                            }
                        }
                        gListData.Add(userLogin.TrimStart(';'));
                        break; 
                    case eNote:
                        gListData.Add(fieldValue);
                        break;
                    case eDateTime:
                    case eDateTime1:
                        gListData.Add(AssignDateFormat(metadataFormat.customFormat, fieldValue));
                        break;
                    case eLookup:
                        // A single lookup passes an empty lookupID. AssignLookupData fills in the
                        // item id itself when the current field type is a lookup.
                        gListData.Add(AssignLookupData(fieldValue, metadataFormat.customFormat, spSite, string.Empty));
                        break;
                    case eLookupMulti:
                        // Uses the same ";#" to ";" split as multi-choice and also skips the last
                        // element. Unlike multi-choice, empty pieces are not filtered out and are
                        // formatted too.
                        userLogin = fieldValue.Replace(";#", ";").TrimStart(';');
                        splitValue = userLogin.Split(';');
                        userLogin = string.Empty;
                        for (int intCount = 0; intCount < splitValue.Count() - 1; intCount++)
                        {
                            userLogin = string.Format(eCommaFieldSeperator, userLogin, AssignLookupData(splitValue[intCount], metadataFormat.customFormat, spSite, string.Empty));
                        }
                        gListData.Add(userLogin.TrimStart(';'));
                        break;
                    case eBoolean:
                    case eBoolean1:
                        gListData.Add(AssignBooleanValues(fieldValue, metadataFormat.customFormat));
                        break;
                    case eUser:
                    case eUser1:
                        gListData.Add(AssignADUsersFormat(metadataFormat.customFormat, fieldValue));
                        break;
                    case eUserMulti:
                        // The user list is split on ';' without first replacing ";#". The loop
                        // includes the last element and skips empty pieces. Each piece keeps any
                        // id prefix, which AssignADUsersFormat strips.
                        splitValue = fieldValue.Split(';');
                        string retValue = string.Empty;
                        for (int intCount = 0; intCount <= splitValue.Count() - 1; intCount++)
                        {
                            if (!string.IsNullOrEmpty(splitValue[intCount]))
                                retValue = string.Format(eCommaFieldSeperator, retValue, AssignADUsersFormat(metadataFormat.customFormat, splitValue[intCount]));
                        }
                        gListData.Add(retValue.TrimStart(';'));
                        break;
                    case eCounter:
                    case eCurrency:
                    case eComputed:
                        gListData.Add(fieldValue);
                        break;
                    case eChoice1:
                    case eChoice2:
                         // eChoice1 and eChoice2 repeat the eChoice logic exactly: trim, 1-based
                         // position lookup, then lookup formatting.
                         booleanValue = spSite.GetChoices();
                         userLogin = fieldValue.Replace(";#", ";").TrimEnd(';');
                         intResult = 1;
                         foreach (string id in booleanValue)
                         {
                             if (id.Equals(userLogin))
                                 break;
                             else
                                 intResult++;
                         }
                         gListData.Add(AssignLookupData(userLogin, metadataFormat.customFormat, spSite, intResult.ToString()));
                        break;
                    case eSPGroup:
                    case eSPGroupMulti:
                        retValue = string.Empty;
                        // A multi-group value that is empty is exported unchanged. Otherwise every
                        // ';' piece, empty ones included, goes through AssignSPGroupFormat and the
                        // results are joined.
                        if (columnType.Equals(eSPGroupMulti))
                        {
                            if (string.IsNullOrEmpty(fieldValue))
                                gListData.Add(fieldValue);
                            else
                            {
                                splitValue = fieldValue.Split(';');
                                for (int intCount = 0; intCount < splitValue.Count(); intCount++)
                                    retValue = string.Format(eCommaFieldSeperator, retValue, AssignSPGroupFormat(metadataFormat.customFormat, splitValue[intCount], spSite));
                                gListData.Add(retValue.TrimStart(';'));
                            }
                        }
                        else
                            gListData.Add(AssignSPGroupFormat(metadataFormat.customFormat, fieldValue, spSite));
                        break;
                    case eAttachments:
                        gListData.Add(fieldValue);
                        break;
                    case eManagedMetadata:
                        gListData.Add(AssignTermStore(fieldValue, metadataFormat.customFormat));
                        break; 
                    // Location-type columns are handled as phone numbers through the metadata
                    // converter.
                    case eLocation:
                        gListData.Add(AssignClientPhoneNumber(fieldValue, metadataFormat.customFormat));
                        break;
               
                    // eSPGroup1 is recognised by AssignMatchedMetadataFormats but has no case
                    // here, so it falls to this branch and is exported unformatted.
                    default:
                        gListData.Add(fieldValue);
                        break;
                }             
            }
            catch (Exception exeGetMatchedMetadataFormat)
            {
                // A failure here records a column-level entry once per column name, then still
                // appends the raw value so the column is not left without a value.
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eColumnFailureFormat, gColumnName, Environment.NewLine);
                gListData.Add(fieldValue);
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eGetMatchedMetaDataFormatFailed, exeGetMatchedMetadataFormat.Message);
            }
        }

        /// <summary>
        /// Assign Term Store Values.
        /// </summary>
        /// <param name="columnValue">Column Values</param>
        /// <param name="customFormat">Custom Format</param>
        /// <returns>returns  Term store values</returns>
        private string AssignTermStore(string columnValue, string customFormat)
        {
            // _grayErrorFormat holds the error text the converter returns. When it is non-empty,
            // the converter's result is discarded.
            string _retVal = string.Empty,
                   _grayErrorFormat = string.Empty;

            try
            {
                switch (customFormat)
                {
                    case eTermStoreValueFormat:
                        // RetrieveTermValue writes the formatted term through the ref argument and
                        // returns error text. The final flag is false here and true for the
                        // value-plus-id format.
                        _grayErrorFormat = objMetaData.GetMetadataConverter().RetrieveTermValue(columnValue, isWiki, ref _retVal, false);
                        break;
                    case eTermStoreValueIDFormat:
                        _grayErrorFormat = objMetaData.GetMetadataConverter().RetrieveTermValue(columnValue, isWiki, ref _retVal, true);
                        break;
                    case eTermStoreTermIDFormat:
                        // Takes the text after the first eTermIDSeparator. If there is none,
                        // IndexOf returns -1, so the substring starts at 0 and keeps the whole
                        // value.
                        string termID = columnValue.Substring(columnValue.IndexOf(eTermIDSeparator) + 1);
                        if (!string.IsNullOrEmpty(termID))
                        {
                            termID = termID.Replace(eTermIDRemoveText, "");
                            // The cleaned id must split on spaces into at least two parts. Fewer
                            // parts throw IndexOutOfRangeException, which the catch turns into the
                            // original columnValue.
                            string[] termParts = termID.Split(' ');
                            termID = string.Format(eTermIDFormat, termParts[0], termParts[1]);
                        }
                        _retVal = termID;
                        break;

                    default:
                        _retVal = columnValue;
                        break;
                }

                // Any converter error text overrides the result: the raw value is exported and the
                // message, minus a trailing period, is written to grayErrorLog.
                if (!string.IsNullOrEmpty(_grayErrorFormat))
                {
                    _retVal = columnValue;
                    if (!grayErrorLog.ToString().Contains(gColumnName))
                        grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, _grayErrorFormat.TrimEnd('.'), Environment.NewLine);
                }
            }
            catch (Exception exeAssignTermStore)
            {
                // Unexpected exceptions follow the same fallback: one grayErrorLog entry per
                // column, the original value returned, and a log line.
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exeAssignTermStore.Message, Environment.NewLine);
                _retVal = columnValue;
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignTermStoreFailed, exeAssignTermStore.Message);
            }
            return _retVal;
        }

        /// <summary>
        /// Assign Boolean Values.
        /// </summary>
        /// <param name="columnValue">Column Values</param>
        /// <param name="customFormat">Custom Format</param>
        /// <returns>returns  Sharepoint Boolean Values</returns>
        private string AssignBooleanValues(string columnValue, string customFormat)
        {
            // Every known format counts only eTrue or eOne as true. Any other text, including
            // empty, maps to the false form. An unknown format returns the value unchanged. A null
            // value throws inside the switch and is returned as null.
            try
            {
                switch (customFormat)
                {
                    case eTrueFalseFormat:
                        if (columnValue.Equals(eTrue) || columnValue.Equals(eOne))
                            columnValue = eTrue;
                        else
                            columnValue = eFalse;
                        break;
                    // This format case uses the same constant as the eBoolean column type. A
                    // custom format equal to that text gives the eBooleanTrue/eBooleanFalse pair.
                    case eBoolean:
                        if (columnValue.Equals(eTrue) || columnValue.Equals(eOne))
                            columnValue = eBooleanTrue;
                        else
                            columnValue = eBooleanFalse;
                        break;
                    case eOneZeroFormat:
                        if (columnValue.Equals(eTrue) || columnValue.Equals(eOne))
                            columnValue = eOne;
                        else
                            columnValue = eZero;
                        break;
                    case eYesNoFormat:
                        if (columnValue.Equals(eTrue) || columnValue.Equals(eOne))
                            columnValue = eYes;
                        else
                            columnValue = eNo;
                        break;
                    case eOnOffFormat:
                        if (columnValue.Equals(eTrue) || columnValue.Equals(eOne))
                            columnValue = eOn;
                        else
                            columnValue = eOff;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception exeBoolean)
            {
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exeBoolean.Message, Environment.NewLine);
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignBooleanValueFailed, exeBoolean.Message);
            }

            return columnValue;
        }

        /// <summary>
        /// Assign Lookup Data.
        /// </summary>
        /// <param name="columnValue">Column Values</param>
        /// <param name="customFormat">Custom Format</param>
        /// <param name="spSite">Collaboration Site</param>
        /// <param name="lookupID">Lookup ID</param>
        /// <returns>returns  Lookup Format Values</returns>
        private string AssignLookupData(string columnValue, string customFormat, ICollaborationSite spSite, string lookupID)
        {
            // itemID starts as the caller's lookupID: the choice position for choices, or empty
            // for lookups. For lookup fields it may be replaced by GetLookupID.
            string itemID = lookupID;
            string lookupError = string.Empty;

            try
            {
                // The field type is read from spSite's current field, not passed in. Only lookup
                // or multi-lookup fields query GetLookupID, which returns error text and may
                // update itemID through ref.
                if (spSite.GetFieldType().Equals(eLookup) || spSite.GetFieldType().Equals(eLookupMulti))
                    lookupError = spSite.GetLookupID(columnValue, ref itemID);

                // Placeholders are filled in the format. For a format equal to eValue + " - " +
                // eID, value "Red" at position 2 gives "Red - 2". The eID placeholder is left in
                // place when itemID equals eEmptyLookupID.
                if (customFormat.Contains(eValue))
                    customFormat = customFormat.Replace(eValue, columnValue);
                if (customFormat.Contains(eID) && !itemID.Equals(eEmptyLookupID))
                    customFormat = customFormat.Replace(eID, itemID);
                if (string.IsNullOrEmpty(customFormat) && !itemID.Equals(eEmptyLookupID))
                {
                    customFormat = customFormat.Replace(eValue, string.Empty);
                    customFormat = customFormat.Replace(eID, string.Empty);
                }

                // A lookup error is recorded once per column name, and the next check replaces the
                // formatted text with the raw value.
                if (!string.IsNullOrEmpty(lookupError) && !grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, lookupError, Environment.NewLine);
                if (!string.IsNullOrEmpty(lookupError))
                    customFormat = columnValue;
            }
            catch (Exception exeLookup)
            {
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exeLookup.Message, Environment.NewLine);
                // Any exception, including a null customFormat failing at Contains, exports the
                // raw value.
                customFormat = columnValue;
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignLookupValueFailed, exeLookup.Message);
            }

            return customFormat;
        }

        /// <summary>
        /// Assign Date Formate Value.
        /// </summary>
        /// <param name="customFormat">Custom Format</param>
        /// <param name="dateValue">Column Values</param>
        /// <returns>returns  Date Formate Values</returns>
        private string AssignDateFormat(string customFormat, string dateValue)
        {
            try
            {
                // If TryParse fails, the value is not formatted, so an empty or unparsable
                // value is exported as the original text.
                DateTime _date = DateTime.Now;

                if (DateTime.TryParse(dateValue, out _date))
                {
                    // ToString(customFormat) can throw FormatException for an invalid pattern.
                    // Because dateValue is only reassigned after it succeeds, the catch returns
                    // the original text. TryParse uses the current culture.
                    dateValue = _date.ToString(customFormat);
                }
            }
            catch (Exception exeAssignDate)
            {
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exeAssignDate.Message, Environment.NewLine);
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignDateFormatValueFailed, exeAssignDate.Message);
            }

            return dateValue;
        }

        /// <summary>
        /// Assign AD User Format.
        /// </summary>
        /// <param name="customFormat">Custom Format</param>
        /// <param name="columnValue">Column Values</param>
        /// <returns>returns  AD Users Format Values</returns>
        private string AssignADUsersFormat(string customFormat, string columnValue)
        {
            // userGroupDatarow is a deferred query. It runs once for the count check and again for
            // FirstOrDefault.
            IEnumerable<DataRow> userGroupDatarow;            
            string userLogin = string.Empty,
                 userDisplayName = string.Empty,
                 userUPN = string.Empty,
                 users = string.Empty,
                 title = string.Empty;

            DataRow dataRow;

            try
            {
                // When the value contains eValueSeperator, everything up to and including the
                // first '#' is dropped. For example, "5;#x" becomes "x".
                if (columnValue.Contains(eValueSeperator))
                {
                    columnValue = columnValue.Substring(columnValue.IndexOf('#') + 1);
                }

                // Rows come from clientDomainSettings.GetUserGroupRows(). A row matches when its
                // LoginName equals the value after both are lower-cased.
                userGroupDatarow = from userList in clientDomainSettings.GetUserGroupRows().ToList().Cast<DataRow>()
                                   where
                                   userList.Field<string>(UserGroupRow.Fields.LoginName).ToLower() == columnValue.ToLower()
                                   select userList;

                userLogin = string.Empty;
                userDisplayName = string.Empty;
                userUPN = string.Empty;
                users = string.Empty;
                title = string.Empty;

                if (userGroupDatarow.ToList().Count > 0)
                {
                    dataRow = userGroupDatarow.FirstOrDefault();
                    // These fields come from the first matching row. When several rows match, the
                    // later ones are ignored.
                    userLogin = dataRow[eLoginColumn].ToString();
                    userDisplayName = dataRow[eTitle].ToString();
                    users = dataRow[eMailColumn].ToString();
                    title = dataRow[eUserGroupRowTitle].ToString();

                    // A null customFormat with a found user skips all replacement and returns
                    // null.
                    if (customFormat != null)
                    {
                        // Replacements run in this order, each on the previous result. If a
                        // substituted value itself contains a later placeholder's text, that text
                        // is replaced too.
                        if (customFormat.Contains(eUserGroupRowTitle))
                            customFormat = customFormat.Replace(eUserGroupRowTitle, title);
                        if (customFormat.Contains(eTitle))
                            customFormat = customFormat.Replace(eTitle, ResetToNull(userDisplayName));
                        if (customFormat.Contains(eLogin))
                            customFormat = customFormat.Replace(eLogin, userLogin);
                        if (customFormat.Contains(eMail))
                            customFormat = customFormat.Replace(eMail, users);
                        // The user principal name needs a directory lookup. AD settings are
                        // deserialized from the application data path. The domain is the part of
                        // userDisplayName before eDomainSaperator. If that separator is missing,
                        // Substring throws and the catch exports the raw value.
                        if (customFormat.Contains(eUserPrincipalName))
                        {
                            PrincipalContext context = null;
                            ADSettings aDSettingsConfig = SerializationHelper<ADSettings>.Deserialize(ApplicationPath.GetAppDataPath() + eSettingsFilePath);
                            if (aDSettingsConfig != null)
                            {
                                string domainName = userDisplayName.Substring(0, userDisplayName.IndexOf(eDomainSaperator));
                                domainName = ResetToNull(domainName).ToUpper();
                                // Credential profiles are matched to the domain by ProfileName,
                                // compared in upper case.
                                IList<ADCredentialsInformaitons> main = aDSettingsConfig.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>().Where(aDCredentialsInformaitons
                                                        => aDCredentialsInformaitons.ProfileName.ToUpper() == domainName).ToList();
                                if (main.Count > 0)
                                {
                                    // Credentials come from decrypting the first matching
                                    // profile's ProfileName. The loop body always uses main[0] and
                                    // breaks after one pass, so only the first profile and its
                                    // server are tried.
                                    NetworkCredential credentials = (NetworkCredential)SecretAPI.DecryptString(main[0].ProfileName);
                                    foreach (ADCredentialsInformaitons aDCredentialsInformaitons in main)
                                    {
                                        using (PrincipalContext principalContext = context = new PrincipalContext(ContextType.Domain, main[0].ServerName, credentials.UserName, credentials.Password))
                                        {
                                            // FindByIdentity searches by display name. When it
                                            // finds nothing it returns null, and reading
                                            // UserPrincipalName then throws, which the catch turns
                                            // into the raw value.
                                            ADPrincipal userPrincipal = ADPrincipal.FindByIdentity(context, userDisplayName);
                                            userUPN = customFormat.Replace(eUserPrincipalName, userPrincipal.UserPrincipalName);
                                            customFormat = userUPN;
                                            break;
                                        }
                                    }

                                    // An empty UPN, a missing profile or missing AD settings all
                                    // lead to the same AD import error entry, with the raw value
                                    // exported.
                                    if (string.IsNullOrEmpty(userUPN))
                                    {
                                        if (!grayErrorLog.ToString().Contains(gColumnName))
                                            grayErrorLog.AppendFormat(MessageManager.eADErrorImportPath, gListName, gColumnName, gFieldValue, Environment.NewLine);
                                        customFormat = columnValue;
                                    }
                                }
                                else
                                {
                                    if (!grayErrorLog.ToString().Contains(gColumnName))
                                        grayErrorLog.AppendFormat(MessageManager.eADErrorImportPath, gListName, gColumnName, gFieldValue, Environment.NewLine);
                                    customFormat = columnValue;
                                }
                            }
                            else
                            {
                                if (!grayErrorLog.ToString().Contains(gColumnName))
                                    grayErrorLog.AppendFormat(MessageManager.eADErrorImportPath, gListName, gColumnName, gFieldValue, Environment.NewLine);
                                customFormat = columnValue;
                            }
                        }
                    }
                }
                else
                {
                    // No matching user row means the raw value is exported. The grayErrorLog
                    // message depends on GetLastError: empty means the person does not exist,
                    // containing eErrorSeperator means the display-name message, and anything else
                    // is logged as the error text.
                    customFormat = columnValue;
                    if (!grayErrorLog.ToString().Contains(gColumnName))
                    {
                        if (string.IsNullOrEmpty(clientDomainSettings.GetLastError()))
                            grayErrorLog.AppendFormat(MessageManager.eErrorPersonNotExist, gListName, gColumnName, gFieldValue, Environment.NewLine);
                        else if (clientDomainSettings.GetLastError().Contains(eErrorSeperator))
                            grayErrorLog.AppendFormat(MessageManager.eErrorDisplayName, gListName, gColumnName, gFieldValue, Environment.NewLine);
                        else
                            grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, clientDomainSettings.GetLastError(), Environment.NewLine);
                    }
                }
            }
            catch (Exception exeUserGroup)
            {
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exeUserGroup.Message, Environment.NewLine);
                customFormat = columnValue;
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignADUserFormatFailed, exeUserGroup.Message);
            }

            return customFormat;
        }

        /// <summary>
        /// Assign Client Phone Number.
        /// </summary>
        /// <param name="columnValue">Column Values</param>
        /// <param name="customFormat">Custom Format</param>
        /// <returns>returns  Sharepoint Client Phone Number</returns>
        private string AssignClientPhoneNumber(string columnValue, string customFormat)
        {
            // connectPhoneNumber receives error text from ConnectPhoneNo. When it stays empty, the
            // phone lookup succeeded and a specific number can be chosen.
            string connectPhoneNumber = string.Empty;
            try
            {
                // ConnectPhoneNo gets the site URL, the metadata object, the value and isWiki. Its
                // return value replaces columnValue before the format is applied.
                columnValue = objMetaData.GetMetadataConverter().ConnectPhoneNo(clientDomainSettings.GetSiteUrl(),
                    objMetaData,
                    columnValue,
                    isWiki
                    , ref connectPhoneNumber);
                if (string.IsNullOrEmpty(connectPhoneNumber))
                {
                    // Home, mobile and work numbers are read from the converter after the connect
                    // call, with leading ';' trimmed. Any other format keeps the value
                    // ConnectPhoneNo returned.
                    switch (customFormat)
                    {
                        case eHome:
                            columnValue = objMetaData.GetMetadataConverter().GetPhoneHome().TrimStart(';');
                            break;
                        case eMobile:
                            columnValue = objMetaData.GetMetadataConverter().GetMobile().TrimStart(';');
                            break;
                        case eValue:
                            columnValue = objMetaData.GetMetadataConverter().GetPhoneWork().TrimStart(';');
                            break;                                             
                        default:
                            break;
                    }
                }
                else
                {
                    // On a connect error the value returned by ConnectPhoneNo is kept, and the
                    // message, trimmed of periods, is recorded once per column name.
                    if (!grayErrorLog.ToString().Contains(gColumnName))
                        grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, connectPhoneNumber.Trim('.'), Environment.NewLine);
                }
            }
            catch (Exception exePhoneNumber)
            {
                // If ConnectPhoneNo throws, columnValue was never reassigned, so the original
                // input is returned.
                if (!grayErrorLog.ToString().Contains(gColumnName))
                    grayErrorLog.AppendFormat(MessageManager.eFailureFormat, gListName, gColumnName, gFieldValue, exePhoneNumber.Message, Environment.NewLine);
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eAssignClientPhoneNumberFailed, exePhoneNumber.Message);
            }

            return columnValue;
        }

        /// <summary>
        /// Assign Matched Metadata Format.
        /// </summary>
        /// <param name="columnType">Column Type.</param>
        /// <param name="customFormat">Custom Format.</param>
        /// <returns>Returns Matched Metadata Format.</returns>
        private MetadataFormats AssignMatchedMetadataFormats(string columnType, string customFormat)
        {
            // Every listed type does the same search: the first entry in MetadataCustomFormats
            // whose metadataColumnType text equals columnType. Unlisted types, such as eText,
            // eNote or eCounter, return null, as does a type with no matching entry.
            MetadataFormats matchedMetadataFormat = null;
            try
            {
                switch (columnType)
                {
                    case eNumber:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                           (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eChoice:
                    case eMultiChoice:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                             (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eDateTime:
                    case eDateTime1:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eLookup:
                    case eLookupMulti:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eBoolean:
                    case eBoolean1:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eUser:
                    case eUserMulti:
                    case eUser1:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eChoice1:
                    case eChoice2:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eSPGroup:
                    case eSPGroupMulti:
                    case eSPGroup1:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eManagedMetadata:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;

                    case eLocation:
                        matchedMetadataFormat = exportSettings.Metadata.MetadataCustomFormats.Find
                        (p => p.metadataColumnType.ToString() == columnType);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Exceptions, for example missing export settings, are logged, and null is
                // returned.
                SPListXLog.GetInstance().WriteToLog(eMetaDataList, eMetadataFormatFailed, ex.Message);
            }
            return matchedMetadataFormat;
        }

        #endregion
    }
}
